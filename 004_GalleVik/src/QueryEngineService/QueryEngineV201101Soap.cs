namespace GalleVik.QueryEngineService {
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ServiceModel.ServiceContractAttribute(Namespace="http://services.agresso.com/QueryEngineService/QueryEngineV201101", ConfigurationName="QueryEngineService.QueryEngineV201101Soap")]
    public interface QueryEngineV201101Soap {
        
        [System.ServiceModel.OperationContractAttribute(Action="http://services.agresso.com/QueryEngineService/QueryEngineV201101/GetTemplateProp" +
            "erties", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        TemplateProperties GetTemplateProperties(long templateId, WSCredentials credentials);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://services.agresso.com/QueryEngineService/QueryEngineV201101/GetTemplateProp" +
            "erties", ReplyAction="*")]
        System.Threading.Tasks.Task<TemplateProperties> GetTemplatePropertiesAsync(long templateId, WSCredentials credentials);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://services.agresso.com/QueryEngineService/QueryEngineV201101/GetTemplateResu" +
            "ltAsDataSet", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        TemplateResultAsDataSet GetTemplateResultAsDataSet(InputForTemplateResult input, WSCredentials credentials);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://services.agresso.com/QueryEngineService/QueryEngineV201101/GetTemplateResu" +
            "ltAsDataSet", ReplyAction="*")]
        System.Threading.Tasks.Task<TemplateResultAsDataSet> GetTemplateResultAsDataSetAsync(InputForTemplateResult input, WSCredentials credentials);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://services.agresso.com/QueryEngineService/QueryEngineV201101/GetTemplateResu" +
            "ltOptions", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        TemplateResultOptions GetTemplateResultOptions(WSCredentials credentials);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://services.agresso.com/QueryEngineService/QueryEngineV201101/GetTemplateResu" +
            "ltOptions", ReplyAction="*")]
        System.Threading.Tasks.Task<TemplateResultOptions> GetTemplateResultOptionsAsync(WSCredentials credentials);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://services.agresso.com/QueryEngineService/QueryEngineV201101/GetTemplateResu" +
            "ltAsXML", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        TemplateResultAsXML GetTemplateResultAsXML(InputForTemplateResult input, WSCredentials credentials);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://services.agresso.com/QueryEngineService/QueryEngineV201101/GetTemplateResu" +
            "ltAsXML", ReplyAction="*")]
        System.Threading.Tasks.Task<TemplateResultAsXML> GetTemplateResultAsXMLAsync(InputForTemplateResult input, WSCredentials credentials);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://services.agresso.com/QueryEngineService/QueryEngineV201101/GetSearchCriter" +
            "ia", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        SearchCriteria GetSearchCriteria(long templateId, bool hideUnused, WSCredentials credentials);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://services.agresso.com/QueryEngineService/QueryEngineV201101/GetSearchCriter" +
            "ia", ReplyAction="*")]
        System.Threading.Tasks.Task<SearchCriteria> GetSearchCriteriaAsync(long templateId, bool hideUnused, WSCredentials credentials);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://services.agresso.com/QueryEngineService/QueryEngineV201101/GetExpression", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        Expression GetExpression(long templateId, WSCredentials credentials);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://services.agresso.com/QueryEngineService/QueryEngineV201101/GetExpression", ReplyAction="*")]
        System.Threading.Tasks.Task<Expression> GetExpressionAsync(long templateId, WSCredentials credentials);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://services.agresso.com/QueryEngineService/QueryEngineV201101/GetStatisticalF" +
            "ormula", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        StatisticalFormula GetStatisticalFormula(long templateId, WSCredentials credentials);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://services.agresso.com/QueryEngineService/QueryEngineV201101/GetStatisticalF" +
            "ormula", ReplyAction="*")]
        System.Threading.Tasks.Task<StatisticalFormula> GetStatisticalFormulaAsync(long templateId, WSCredentials credentials);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://services.agresso.com/QueryEngineService/QueryEngineV201101/GetFormatInfo", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        FormatInfo GetFormatInfo(long templateId, WSCredentials credentials);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://services.agresso.com/QueryEngineService/QueryEngineV201101/GetFormatInfo", ReplyAction="*")]
        System.Threading.Tasks.Task<FormatInfo> GetFormatInfoAsync(long templateId, WSCredentials credentials);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://services.agresso.com/QueryEngineService/QueryEngineV201101/GetTemplateList" +
            "", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        TemplateList GetTemplateList(string formList, string descrList, WSCredentials credentials);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://services.agresso.com/QueryEngineService/QueryEngineV201101/GetTemplateList" +
            "", ReplyAction="*")]
        System.Threading.Tasks.Task<TemplateList> GetTemplateListAsync(string formList, string descrList, WSCredentials credentials);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://services.agresso.com/QueryEngineService/QueryEngineV201101/GetTemplateMeta" +
            "Data", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        TemplateMetaData GetTemplateMetaData(long templateId, WSCredentials credentials);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://services.agresso.com/QueryEngineService/QueryEngineV201101/GetTemplateMeta" +
            "Data", ReplyAction="*")]
        System.Threading.Tasks.Task<TemplateMetaData> GetTemplateMetaDataAsync(long templateId, WSCredentials credentials);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://services.agresso.com/QueryEngineService/QueryEngineV201101/About", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        string About();
        
        [System.ServiceModel.OperationContractAttribute(Action="http://services.agresso.com/QueryEngineService/QueryEngineV201101/About", ReplyAction="*")]
        System.Threading.Tasks.Task<string> AboutAsync();
        
        [System.ServiceModel.OperationContractAttribute(Action="http://services.agresso.com/QueryEngineService/QueryEngineV201101/getSessionProfi" +
            "le", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        string getSessionProfile(string Ticket);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://services.agresso.com/QueryEngineService/QueryEngineV201101/getSessionProfi" +
            "le", ReplyAction="*")]
        System.Threading.Tasks.Task<string> getSessionProfileAsync(string Ticket);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://services.agresso.com/QueryEngineService/QueryEngineV201101/wakeUpCall", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        string wakeUpCall(string ticket);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://services.agresso.com/QueryEngineService/QueryEngineV201101/wakeUpCall", ReplyAction="*")]
        System.Threading.Tasks.Task<string> wakeUpCallAsync(string ticket);
    }
}
