namespace GalleVik.QueryEngineService {
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    public partial class QueryEngineV201101SoapClient : System.ServiceModel.ClientBase<GalleVik.QueryEngineService.QueryEngineV201101Soap>, GalleVik.QueryEngineService.QueryEngineV201101Soap {
        
        public QueryEngineV201101SoapClient() {
        }
        
        public QueryEngineV201101SoapClient(string endpointConfigurationName) : 
                base(endpointConfigurationName) {
        }
        
        public QueryEngineV201101SoapClient(string endpointConfigurationName, string remoteAddress) : 
                base(endpointConfigurationName, remoteAddress) {
        }
        
        public QueryEngineV201101SoapClient(string endpointConfigurationName, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(endpointConfigurationName, remoteAddress) {
        }
        
        public QueryEngineV201101SoapClient(System.ServiceModel.Channels.Binding binding, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(binding, remoteAddress) {
        }
        
        public TemplateProperties GetTemplateProperties(long templateId, WSCredentials credentials) {
            return base.Channel.GetTemplateProperties(templateId, credentials);
        }
        
        public System.Threading.Tasks.Task<TemplateProperties> GetTemplatePropertiesAsync(long templateId, WSCredentials credentials) {
            return base.Channel.GetTemplatePropertiesAsync(templateId, credentials);
        }
        
        public TemplateResultAsDataSet GetTemplateResultAsDataSet(InputForTemplateResult input, WSCredentials credentials) {
            return base.Channel.GetTemplateResultAsDataSet(input, credentials);
        }
        
        public System.Threading.Tasks.Task<TemplateResultAsDataSet> GetTemplateResultAsDataSetAsync(InputForTemplateResult input, WSCredentials credentials) {
            return base.Channel.GetTemplateResultAsDataSetAsync(input, credentials);
        }
        
        public TemplateResultOptions GetTemplateResultOptions(WSCredentials credentials) {
            return base.Channel.GetTemplateResultOptions(credentials);
        }
        
        public System.Threading.Tasks.Task<TemplateResultOptions> GetTemplateResultOptionsAsync(WSCredentials credentials) {
            return base.Channel.GetTemplateResultOptionsAsync(credentials);
        }
        
        public TemplateResultAsXML GetTemplateResultAsXML(InputForTemplateResult input, WSCredentials credentials) {
            return base.Channel.GetTemplateResultAsXML(input, credentials);
        }
        
        public System.Threading.Tasks.Task<TemplateResultAsXML> GetTemplateResultAsXMLAsync(InputForTemplateResult input, WSCredentials credentials) {
            return base.Channel.GetTemplateResultAsXMLAsync(input, credentials);
        }
        
        public SearchCriteria GetSearchCriteria(long templateId, bool hideUnused, WSCredentials credentials) {
            return base.Channel.GetSearchCriteria(templateId, hideUnused, credentials);
        }
        
        public System.Threading.Tasks.Task<SearchCriteria> GetSearchCriteriaAsync(long templateId, bool hideUnused, WSCredentials credentials) {
            return base.Channel.GetSearchCriteriaAsync(templateId, hideUnused, credentials);
        }
        
        public Expression GetExpression(long templateId, WSCredentials credentials) {
            return base.Channel.GetExpression(templateId, credentials);
        }
        
        public System.Threading.Tasks.Task<Expression> GetExpressionAsync(long templateId, WSCredentials credentials) {
            return base.Channel.GetExpressionAsync(templateId, credentials);
        }
        
        public StatisticalFormula GetStatisticalFormula(long templateId, WSCredentials credentials) {
            return base.Channel.GetStatisticalFormula(templateId, credentials);
        }
        
        public System.Threading.Tasks.Task<StatisticalFormula> GetStatisticalFormulaAsync(long templateId, WSCredentials credentials) {
            return base.Channel.GetStatisticalFormulaAsync(templateId, credentials);
        }
        
        public FormatInfo GetFormatInfo(long templateId, WSCredentials credentials) {
            return base.Channel.GetFormatInfo(templateId, credentials);
        }
        
        public System.Threading.Tasks.Task<FormatInfo> GetFormatInfoAsync(long templateId, WSCredentials credentials) {
            return base.Channel.GetFormatInfoAsync(templateId, credentials);
        }
        
        public TemplateList GetTemplateList(string formList, string descrList, WSCredentials credentials) {
            return base.Channel.GetTemplateList(formList, descrList, credentials);
        }
        
        public System.Threading.Tasks.Task<TemplateList> GetTemplateListAsync(string formList, string descrList, WSCredentials credentials) {
            return base.Channel.GetTemplateListAsync(formList, descrList, credentials);
        }
        
        public TemplateMetaData GetTemplateMetaData(long templateId, WSCredentials credentials) {
            return base.Channel.GetTemplateMetaData(templateId, credentials);
        }
        
        public System.Threading.Tasks.Task<TemplateMetaData> GetTemplateMetaDataAsync(long templateId, WSCredentials credentials) {
            return base.Channel.GetTemplateMetaDataAsync(templateId, credentials);
        }
        
        public string About() {
            return base.Channel.About();
        }
        
        public System.Threading.Tasks.Task<string> AboutAsync() {
            return base.Channel.AboutAsync();
        }
        
        public string getSessionProfile(string Ticket) {
            return base.Channel.getSessionProfile(Ticket);
        }
        
        public System.Threading.Tasks.Task<string> getSessionProfileAsync(string Ticket) {
            return base.Channel.getSessionProfileAsync(Ticket);
        }
        
        public string wakeUpCall(string ticket) {
            return base.Channel.wakeUpCall(ticket);
        }
        
        public System.Threading.Tasks.Task<string> wakeUpCallAsync(string ticket) {
            return base.Channel.wakeUpCallAsync(ticket);
        }
    }
}
