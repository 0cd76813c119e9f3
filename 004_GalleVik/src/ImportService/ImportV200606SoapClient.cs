namespace GalleVik.ImportService {
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    public partial class ImportV200606SoapClient : System.ServiceModel.ClientBase<GalleVik.ImportService.ImportV200606Soap>, GalleVik.ImportService.ImportV200606Soap {
        
        public ImportV200606SoapClient() {
        }
        
        public ImportV200606SoapClient(string endpointConfigurationName) : 
                base(endpointConfigurationName) {
        }
        
        public ImportV200606SoapClient(string endpointConfigurationName, string remoteAddress) : 
                base(endpointConfigurationName, remoteAddress) {
        }
        
        public ImportV200606SoapClient(string endpointConfigurationName, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(endpointConfigurationName, remoteAddress) {
        }
        
        public ImportV200606SoapClient(System.ServiceModel.Channels.Binding binding, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(binding, remoteAddress) {
        }
    }
}
