namespace GalleVik.DocArchiveService {
    // Written from IntegrationHelper.GetDocument, in the form of the QueryEngine reference beside
    // it, since no service description is at hand; it holds the two operations the code calls.
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ServiceModel.ServiceContractAttribute(Namespace="http://services.agresso.com/DocArchiveService/DocArchiveV201101", ConfigurationName="DocArchiveService.DocArchiveV201101Soap")]
    public interface DocArchiveV201101Soap {
        
        [System.ServiceModel.OperationContractAttribute(Action="http://services.agresso.com/DocArchiveService/DocArchiveV201101/CheckOut", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        DocumentResponse CheckOut(DocumentRequest request, WSCredentials credentials);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://services.agresso.com/DocArchiveService/DocArchiveV201101/CancelCheckOut", ReplyAction="*")]
        [System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults=true)]
        DocumentResponse CancelCheckOut(DocumentRequest request, WSCredentials credentials);
    }
}
