namespace GalleVik.PlanningService {
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    public partial class PlanningV201302SoapClient : System.ServiceModel.ClientBase<GalleVik.PlanningService.PlanningV201302Soap>, GalleVik.PlanningService.PlanningV201302Soap {
        
        public PlanningV201302SoapClient() {
        }
        
        public PlanningV201302SoapClient(string endpointConfigurationName) : 
                base(endpointConfigurationName) {
        }
        
        public PlanningV201302SoapClient(string endpointConfigurationName, string remoteAddress) : 
                base(endpointConfigurationName, remoteAddress) {
        }
        
        public PlanningV201302SoapClient(string endpointConfigurationName, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(endpointConfigurationName, remoteAddress) {
        }
        
        public PlanningV201302SoapClient(System.ServiceModel.Channels.Binding binding, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(binding, remoteAddress) {
        }
    }
}
