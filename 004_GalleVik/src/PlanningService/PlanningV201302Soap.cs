namespace GalleVik.PlanningService {
    // IntegrationHelper only builds this client and gives it the domain login; it calls no
    // operation, so the contract holds none.
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ServiceModel.ServiceContractAttribute(Namespace="http://services.agresso.com/PlanningService/PlanningV201302", ConfigurationName="PlanningService.PlanningV201302Soap")]
    public interface PlanningV201302Soap {
    }
}
