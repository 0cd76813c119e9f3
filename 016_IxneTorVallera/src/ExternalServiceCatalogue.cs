namespace IxneTor.Vallera {
    using System.ServiceModel;
    
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ServiceModel.ServiceContractAttribute(Namespace="http://incit.vallera.eu/service/", ConfigurationName="Vallera.ExternalServiceCatalogue")]
    public interface ExternalServiceCatalogue {
        
        [System.ServiceModel.OperationContractAttribute(Action="http://incit.vallera.eu/service/ChangeAssignmentStatus/UpdateAssignmentStatus", ReplyAction="http://incit.vallera.eu/service/ChangeAssignmentStatus/UpdateAssignmentStatusResponse")]
        ExecutionResult UpdateAssignmentStatus(UpdateAssignmentStatusRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://incit.vallera.eu/service/ChangeAssignmentStatus/UpdateAssignmentStatus", ReplyAction="http://incit.vallera.eu/service/ChangeAssignmentStatus/UpdateAssignmentStatusResponse")]
        System.Threading.Tasks.Task<ExecutionResult> UpdateAssignmentStatusAsync(UpdateAssignmentStatusRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://incit.vallera.eu/service/CreateAssignment/CreateAssignment", ReplyAction="http://incit.vallera.eu/service/CreateAssignment/CreateAssignmentResponse")]
        CreateNewEntityResult CreateAssignment(CreateAssignmentRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://incit.vallera.eu/service/CreateAssignment/CreateAssignment", ReplyAction="http://incit.vallera.eu/service/CreateAssignment/CreateAssignmentResponse")]
        System.Threading.Tasks.Task<CreateNewEntityResult> CreateAssignmentAsync(CreateAssignmentRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://incit.vallera.eu/service/ICreateAssignmentDocumentConnection/CreateAssingmentDocum" +
            "entConnection", ReplyAction="http://incit.vallera.eu/service/ICreateAssignmentDocumentConnection/CreateAssingmentDocumentConnection" +
            "Response")]
        ExecutionResult CreateAssingmentDocumentConnection(CreateAssignmentDocumentConnectionRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://incit.vallera.eu/service/ICreateAssignmentDocumentConnection/CreateAssingmentDocum" +
            "entConnection", ReplyAction="http://incit.vallera.eu/service/ICreateAssignmentDocumentConnection/CreateAssingmentDocumentConnection" +
            "Response")]
        System.Threading.Tasks.Task<ExecutionResult> CreateAssingmentDocumentConnectionAsync(CreateAssignmentDocumentConnectionRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://incit.vallera.eu/service/ICreateDocument/CreateDocument", ReplyAction="http://incit.vallera.eu/service/ICreateDocument/CreateDocumentResponse")]
        CreateNewEntityResult CreateDocument(CreateDocumentRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://incit.vallera.eu/service/ICreateDocument/CreateDocument", ReplyAction="http://incit.vallera.eu/service/ICreateDocument/CreateDocumentResponse")]
        System.Threading.Tasks.Task<CreateNewEntityResult> CreateDocumentAsync(CreateDocumentRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://incit.vallera.eu/service/GetAssignment/GetAssignment", ReplyAction="http://incit.vallera.eu/service/GetAssignment/GetAssignmentResponse")]
        GetAssignmentResult GetAssignment(GetDataByCodeRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://incit.vallera.eu/service/GetAssignment/GetAssignment", ReplyAction="http://incit.vallera.eu/service/GetAssignment/GetAssignmentResponse")]
        System.Threading.Tasks.Task<GetAssignmentResult> GetAssignmentAsync(GetDataByCodeRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://incit.vallera.eu/service/GetAssignments/GetAssignmentList07491", ReplyAction="http://incit.vallera.eu/service/GetAssignments/GetAssignmentList07491Response")]
        GetAssignmentListResult07491 GetAssignmentList07491(GetAssignmentListRequest07491 request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://incit.vallera.eu/service/GetAssignments/GetAssignmentList07491", ReplyAction="http://incit.vallera.eu/service/GetAssignments/GetAssignmentList07491Response")]
        System.Threading.Tasks.Task<GetAssignmentListResult07491> GetAssignmentList07491Async(GetAssignmentListRequest07491 request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://incit.vallera.eu/service/IGetDocument/GetDocument", ReplyAction="http://incit.vallera.eu/service/IGetDocument/GetDocumentResponse")]
        GetDocumentResult GetDocument(GetDocumentRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://incit.vallera.eu/service/IGetDocument/GetDocument", ReplyAction="http://incit.vallera.eu/service/IGetDocument/GetDocumentResponse")]
        System.Threading.Tasks.Task<GetDocumentResult> GetDocumentAsync(GetDocumentRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://incit.vallera.eu/service/IGetConnectedDocumentsStandard/GetDocumentsConnectedToOb" +
            "ject", ReplyAction="http://incit.vallera.eu/service/IGetConnectedDocumentsStandard/GetDocumentsConnectedToObjectRespon" +
            "se")]
        DocumentFileResult GetDocumentsConnectedToObject(DocumentFileRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://incit.vallera.eu/service/IGetConnectedDocumentsStandard/GetDocumentsConnectedToOb" +
            "ject", ReplyAction="http://incit.vallera.eu/service/IGetConnectedDocumentsStandard/GetDocumentsConnectedToObjectRespon" +
            "se")]
        System.Threading.Tasks.Task<DocumentFileResult> GetDocumentsConnectedToObjectAsync(DocumentFileRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://incit.vallera.eu/service/UpdateAssignment07491/UpdateAssignment07401", ReplyAction="http://incit.vallera.eu/service/UpdateAssignment07491/UpdateAssignment07401Response")]
        ExecutionResult UpdateAssignment07401(UpdateAssignmentRequest07491 request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://incit.vallera.eu/service/UpdateAssignment07491/UpdateAssignment07401", ReplyAction="http://incit.vallera.eu/service/UpdateAssignment07491/UpdateAssignment07401Response")]
        System.Threading.Tasks.Task<ExecutionResult> UpdateAssignment07401Async(UpdateAssignmentRequest07491 request);
    }
}
