namespace GalleVik.DocArchiveService {
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    public partial class DocArchiveV201101SoapClient : System.ServiceModel.ClientBase<GalleVik.DocArchiveService.DocArchiveV201101Soap>, GalleVik.DocArchiveService.DocArchiveV201101Soap {
        
        public DocArchiveV201101SoapClient() {
        }
        
        public DocArchiveV201101SoapClient(string endpointConfigurationName) : 
                base(endpointConfigurationName) {
        }
        
        public DocArchiveV201101SoapClient(string endpointConfigurationName, string remoteAddress) : 
                base(endpointConfigurationName, remoteAddress) {
        }
        
        public DocArchiveV201101SoapClient(string endpointConfigurationName, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(endpointConfigurationName, remoteAddress) {
        }
        
        public DocArchiveV201101SoapClient(System.ServiceModel.Channels.Binding binding, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(binding, remoteAddress) {
        }
        
        public DocumentResponse CheckOut(DocumentRequest request, WSCredentials credentials) {
            return base.Channel.CheckOut(request, credentials);
        }
        
        public DocumentResponse CancelCheckOut(DocumentRequest request, WSCredentials credentials) {
            return base.Channel.CancelCheckOut(request, credentials);
        }
    }
}
