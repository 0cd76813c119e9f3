namespace GalleVik.ImportService {
    // IntegrationHelper only builds this client and gives it the domain login; it calls no
    // operation, so the contract holds none.
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ServiceModel.ServiceContractAttribute(Namespace="http://services.agresso.com/ImportService/ImportV200606", ConfigurationName="ImportService.ImportV200606Soap")]
    public interface ImportV200606Soap {
    }
}
