namespace GalleVik.ProjectService {
    
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ServiceModel.ServiceContractAttribute(Namespace="http://services.agresso.com/ProjectService/Project", ConfigurationName="ProjectService.ProjectSoap")]
    public interface ProjectSoap {
        
        // CODEGEN: Generating message contract since the wrapper name (GetProject) of message GetProjectRequest does not match the default value (GetProject)
        [System.ServiceModel.OperationContractAttribute(Action="http://services.agresso.com/ProjectService/Project/GetProject", ReplyAction="*")]
        GetProjectResponse GetProject(GetProjectRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://services.agresso.com/ProjectService/Project/GetProject", ReplyAction="*")]
        System.Threading.Tasks.Task<GetProjectResponse> GetProjectAsync(GetProjectRequest request);
        
        // CODEGEN: Generating message contract since the wrapper name (GetProjects) of message GetProjectsRequest does not match the default value (GetProjects)
        [System.ServiceModel.OperationContractAttribute(Action="http://services.agresso.com/ProjectService/Project/GetProjects", ReplyAction="*")]
        GetProjectsResponse GetProjects(GetProjectsRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://services.agresso.com/ProjectService/Project/GetProjects", ReplyAction="*")]
        System.Threading.Tasks.Task<GetProjectsResponse> GetProjectsAsync(GetProjectsRequest request);
        
        // CODEGEN: Generating message contract since the wrapper name (GetProjectAndIncludeNewOnWorkflow) of message GetProjectAndIncludeNewOnWorkflowRequest does not match the default value (GetProjectAndIncludeNewOnWorkflow)
        [System.ServiceModel.OperationContractAttribute(Action="http://services.agresso.com/ProjectService/Project/GetProjectAndIncludeNewOnWorkfl" +
            "ow", ReplyAction="*")]
        GetProjectAndIncludeNewOnWorkflowResponse GetProjectAndIncludeNewOnWorkflow(GetProjectAndIncludeNewOnWorkflowRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://services.agresso.com/ProjectService/Project/GetProjectAndIncludeNewOnWorkfl" +
            "ow", ReplyAction="*")]
        System.Threading.Tasks.Task<GetProjectAndIncludeNewOnWorkflowResponse> GetProjectAndIncludeNewOnWorkflowAsync(GetProjectAndIncludeNewOnWorkflowRequest request);
        
        // CODEGEN: Generating message contract since the wrapper name (CreateProject) of message CreateProjectRequest does not match the default value (CreateProject)
        [System.ServiceModel.OperationContractAttribute(Action="http://services.agresso.com/ProjectService/Project/CreateProject", ReplyAction="*")]
        CreateProjectResponse CreateProject(CreateProjectRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://services.agresso.com/ProjectService/Project/CreateProject", ReplyAction="*")]
        System.Threading.Tasks.Task<CreateProjectResponse> CreateProjectAsync(CreateProjectRequest request);
        
        // CODEGEN: Generating message contract since the wrapper name (CreateProjects) of message CreateProjectsRequest does not match the default value (CreateProjects)
        [System.ServiceModel.OperationContractAttribute(Action="http://services.agresso.com/ProjectService/Project/CreateProjects", ReplyAction="*")]
        CreateProjectsResponse CreateProjects(CreateProjectsRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://services.agresso.com/ProjectService/Project/CreateProjects", ReplyAction="*")]
        System.Threading.Tasks.Task<CreateProjectsResponse> CreateProjectsAsync(CreateProjectsRequest request);
        
        // CODEGEN: Generating message contract since the wrapper name (UpdateProject) of message UpdateProjectRequest does not match the default value (UpdateProject)
        [System.ServiceModel.OperationContractAttribute(Action="http://services.agresso.com/ProjectService/Project/UpdateProject", ReplyAction="*")]
        UpdateProjectResponse UpdateProject(UpdateProjectRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://services.agresso.com/ProjectService/Project/UpdateProject", ReplyAction="*")]
        System.Threading.Tasks.Task<UpdateProjectResponse> UpdateProjectAsync(UpdateProjectRequest request);
        
        // CODEGEN: Generating message contract since the wrapper name (ProjectExists) of message ProjectExistsRequest does not match the default value (ProjectExists)
        [System.ServiceModel.OperationContractAttribute(Action="http://services.agresso.com/ProjectService/Project/ProjectExists", ReplyAction="*")]
        ProjectExistsResponse ProjectExists(ProjectExistsRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://services.agresso.com/ProjectService/Project/ProjectExists", ReplyAction="*")]
        System.Threading.Tasks.Task<ProjectExistsResponse> ProjectExistsAsync(ProjectExistsRequest request);
        
        // CODEGEN: Generating message contract since the wrapper name (AddWorkOrders) of message AddWorkOrdersRequest does not match the default value (AddWorkOrders)
        [System.ServiceModel.OperationContractAttribute(Action="http://services.agresso.com/ProjectService/Project/AddWorkOrders", ReplyAction="*")]
        AddWorkOrdersResponse AddWorkOrders(AddWorkOrdersRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://services.agresso.com/ProjectService/Project/AddWorkOrders", ReplyAction="*")]
        System.Threading.Tasks.Task<AddWorkOrdersResponse> AddWorkOrdersAsync(AddWorkOrdersRequest request);
        
        // CODEGEN: Generating message contract since the wrapper name (UpdateWorkOrders) of message UpdateWorkOrdersRequest does not match the default value (UpdateWorkOrders)
        [System.ServiceModel.OperationContractAttribute(Action="http://services.agresso.com/ProjectService/Project/UpdateWorkOrders", ReplyAction="*")]
        UpdateWorkOrdersResponse UpdateWorkOrders(UpdateWorkOrdersRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://services.agresso.com/ProjectService/Project/UpdateWorkOrders", ReplyAction="*")]
        System.Threading.Tasks.Task<UpdateWorkOrdersResponse> UpdateWorkOrdersAsync(UpdateWorkOrdersRequest request);
        
        // CODEGEN: Generating message contract since the wrapper name (AddActivities) of message AddActivitiesRequest does not match the default value (AddActivities)
        [System.ServiceModel.OperationContractAttribute(Action="http://services.agresso.com/ProjectService/Project/AddActivities", ReplyAction="*")]
        AddActivitiesResponse AddActivities(AddActivitiesRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://services.agresso.com/ProjectService/Project/AddActivities", ReplyAction="*")]
        System.Threading.Tasks.Task<AddActivitiesResponse> AddActivitiesAsync(AddActivitiesRequest request);
        
        // CODEGEN: Generating message contract since the wrapper name (UpdateActivities) of message UpdateActivitiesRequest does not match the default value (UpdateActivities)
        [System.ServiceModel.OperationContractAttribute(Action="http://services.agresso.com/ProjectService/Project/UpdateActivities", ReplyAction="*")]
        UpdateActivitiesResponse UpdateActivities(UpdateActivitiesRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://services.agresso.com/ProjectService/Project/UpdateActivities", ReplyAction="*")]
        System.Threading.Tasks.Task<UpdateActivitiesResponse> UpdateActivitiesAsync(UpdateActivitiesRequest request);
        
        // CODEGEN: Generating message contract since the wrapper name (AddConnections) of message AddConnectionsRequest does not match the default value (AddConnections)
        [System.ServiceModel.OperationContractAttribute(Action="http://services.agresso.com/ProjectService/Project/AddConnections", ReplyAction="*")]
        AddConnectionsResponse AddConnections(AddConnectionsRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://services.agresso.com/ProjectService/Project/AddConnections", ReplyAction="*")]
        System.Threading.Tasks.Task<AddConnectionsResponse> AddConnectionsAsync(AddConnectionsRequest request);
        
        // CODEGEN: Generating message contract since the wrapper name (UpdateConnections) of message UpdateConnectionsRequest does not match the default value (UpdateConnections)
        [System.ServiceModel.OperationContractAttribute(Action="http://services.agresso.com/ProjectService/Project/UpdateConnections", ReplyAction="*")]
        UpdateConnectionsResponse UpdateConnections(UpdateConnectionsRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://services.agresso.com/ProjectService/Project/UpdateConnections", ReplyAction="*")]
        System.Threading.Tasks.Task<UpdateConnectionsResponse> UpdateConnectionsAsync(UpdateConnectionsRequest request);
        
        // CODEGEN: Generating message contract since the wrapper name (AddPercentageComplete) of message AddPercentageCompleteRequest does not match the default value (AddPercentageComplete)
        [System.ServiceModel.OperationContractAttribute(Action="http://services.agresso.com/ProjectService/Project/AddPercentageComplete", ReplyAction="*")]
        AddPercentageCompleteResponse AddPercentageComplete(AddPercentageCompleteRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://services.agresso.com/ProjectService/Project/AddPercentageComplete", ReplyAction="*")]
        System.Threading.Tasks.Task<AddPercentageCompleteResponse> AddPercentageCompleteAsync(AddPercentageCompleteRequest request);
        
        // CODEGEN: Generating message contract since the wrapper name (UpdatePercentageComplete) of message UpdatePercentageCompleteRequest does not match the default value (UpdatePercentageComplete)
        [System.ServiceModel.OperationContractAttribute(Action="http://services.agresso.com/ProjectService/Project/UpdatePercentageComplete", ReplyAction="*")]
        UpdatePercentageCompleteResponse UpdatePercentageComplete(UpdatePercentageCompleteRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://services.agresso.com/ProjectService/Project/UpdatePercentageComplete", ReplyAction="*")]
        System.Threading.Tasks.Task<UpdatePercentageCompleteResponse> UpdatePercentageCompleteAsync(UpdatePercentageCompleteRequest request);
        
        // CODEGEN: Generating message contract since the wrapper name (AddRelationValues) of message AddRelationValuesRequest does not match the default value (AddRelationValues)
        [System.ServiceModel.OperationContractAttribute(Action="http://services.agresso.com/ProjectService/Project/AddRelationValues", ReplyAction="*")]
        AddRelationValuesResponse AddRelationValues(AddRelationValuesRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://services.agresso.com/ProjectService/Project/AddRelationValues", ReplyAction="*")]
        System.Threading.Tasks.Task<AddRelationValuesResponse> AddRelationValuesAsync(AddRelationValuesRequest request);
        
        // CODEGEN: Generating message contract since the wrapper name (UpdateRelationValues) of message UpdateRelationValuesRequest does not match the default value (UpdateRelationValues)
        [System.ServiceModel.OperationContractAttribute(Action="http://services.agresso.com/ProjectService/Project/UpdateRelationValues", ReplyAction="*")]
        UpdateRelationValuesResponse UpdateRelationValues(UpdateRelationValuesRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://services.agresso.com/ProjectService/Project/UpdateRelationValues", ReplyAction="*")]
        System.Threading.Tasks.Task<UpdateRelationValuesResponse> UpdateRelationValuesAsync(UpdateRelationValuesRequest request);
        
        // CODEGEN: Generating message contract since the wrapper name (UpdateInvoiceInformation) of message UpdateInvoiceInformationRequest does not match the default value (UpdateInvoiceInformation)
        [System.ServiceModel.OperationContractAttribute(Action="http://services.agresso.com/ProjectService/Project/UpdateInvoiceInformation", ReplyAction="*")]
        UpdateInvoiceInformationResponse UpdateInvoiceInformation(UpdateInvoiceInformationRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://services.agresso.com/ProjectService/Project/UpdateInvoiceInformation", ReplyAction="*")]
        System.Threading.Tasks.Task<UpdateInvoiceInformationResponse> UpdateInvoiceInformationAsync(UpdateInvoiceInformationRequest request);
        
        // CODEGEN: Generating message contract since the wrapper name (AddProjectInformation) of message AddProjectInformationRequest does not match the default value (AddProjectInformation)
        [System.ServiceModel.OperationContractAttribute(Action="http://services.agresso.com/ProjectService/Project/AddProjectInformation", ReplyAction="*")]
        AddProjectInformationResponse AddProjectInformation(AddProjectInformationRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://services.agresso.com/ProjectService/Project/AddProjectInformation", ReplyAction="*")]
        System.Threading.Tasks.Task<AddProjectInformationResponse> AddProjectInformationAsync(AddProjectInformationRequest request);
        
        // CODEGEN: Generating message contract since the wrapper name (UpdateProjectInformation) of message UpdateProjectInformationRequest does not match the default value (UpdateProjectInformation)
        [System.ServiceModel.OperationContractAttribute(Action="http://services.agresso.com/ProjectService/Project/UpdateProjectInformation", ReplyAction="*")]
        UpdateProjectInformationResponse UpdateProjectInformation(UpdateProjectInformationRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://services.agresso.com/ProjectService/Project/UpdateProjectInformation", ReplyAction="*")]
        System.Threading.Tasks.Task<UpdateProjectInformationResponse> UpdateProjectInformationAsync(UpdateProjectInformationRequest request);
        
        // CODEGEN: Generating message contract since the wrapper name (AddInvoiceRules) of message AddInvoiceRulesRequest does not match the default value (AddInvoiceRules)
        [System.ServiceModel.OperationContractAttribute(Action="http://services.agresso.com/ProjectService/Project/AddInvoiceRules", ReplyAction="*")]
        AddInvoiceRulesResponse AddInvoiceRules(AddInvoiceRulesRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://services.agresso.com/ProjectService/Project/AddInvoiceRules", ReplyAction="*")]
        System.Threading.Tasks.Task<AddInvoiceRulesResponse> AddInvoiceRulesAsync(AddInvoiceRulesRequest request);
        
        // CODEGEN: Generating message contract since the wrapper name (UpdateInvoiceRules) of message UpdateInvoiceRulesRequest does not match the default value (UpdateInvoiceRules)
        [System.ServiceModel.OperationContractAttribute(Action="http://services.agresso.com/ProjectService/Project/UpdateInvoiceRules", ReplyAction="*")]
        UpdateInvoiceRulesResponse UpdateInvoiceRules(UpdateInvoiceRulesRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://services.agresso.com/ProjectService/Project/UpdateInvoiceRules", ReplyAction="*")]
        System.Threading.Tasks.Task<UpdateInvoiceRulesResponse> UpdateInvoiceRulesAsync(UpdateInvoiceRulesRequest request);
        
        // CODEGEN: Generating message contract since the wrapper name (AddFlexiFields) of message AddFlexiFieldsRequest does not match the default value (AddFlexiFields)
        [System.ServiceModel.OperationContractAttribute(Action="http://services.agresso.com/ProjectService/Project/AddFlexiFields", ReplyAction="*")]
        AddFlexiFieldsResponse AddFlexiFields(AddFlexiFieldsRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://services.agresso.com/ProjectService/Project/AddFlexiFields", ReplyAction="*")]
        System.Threading.Tasks.Task<AddFlexiFieldsResponse> AddFlexiFieldsAsync(AddFlexiFieldsRequest request);
        
        // CODEGEN: Generating message contract since the wrapper name (UpdateFlexiFields) of message UpdateFlexiFieldsRequest does not match the default value (UpdateFlexiFields)
        [System.ServiceModel.OperationContractAttribute(Action="http://services.agresso.com/ProjectService/Project/UpdateFlexiFields", ReplyAction="*")]
        UpdateFlexiFieldsResponse UpdateFlexiFields(UpdateFlexiFieldsRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://services.agresso.com/ProjectService/Project/UpdateFlexiFields", ReplyAction="*")]
        System.Threading.Tasks.Task<UpdateFlexiFieldsResponse> UpdateFlexiFieldsAsync(UpdateFlexiFieldsRequest request);
        
        // CODEGEN: Generating message contract since the wrapper name (AddMilestones) of message AddMilestonesRequest does not match the default value (AddMilestones)
        [System.ServiceModel.OperationContractAttribute(Action="http://services.agresso.com/ProjectService/Project/AddMilestones", ReplyAction="*")]
        AddMilestonesResponse AddMilestones(AddMilestonesRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://services.agresso.com/ProjectService/Project/AddMilestones", ReplyAction="*")]
        System.Threading.Tasks.Task<AddMilestonesResponse> AddMilestonesAsync(AddMilestonesRequest request);
        
        // CODEGEN: Generating message contract since the wrapper name (UpdateMilestones) of message UpdateMilestonesRequest does not match the default value (UpdateMilestones)
        [System.ServiceModel.OperationContractAttribute(Action="http://services.agresso.com/ProjectService/Project/UpdateMilestones", ReplyAction="*")]
        UpdateMilestonesResponse UpdateMilestones(UpdateMilestonesRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://services.agresso.com/ProjectService/Project/UpdateMilestones", ReplyAction="*")]
        System.Threading.Tasks.Task<UpdateMilestonesResponse> UpdateMilestonesAsync(UpdateMilestonesRequest request);
        
        // CODEGEN: Generating message contract since the wrapper name (About) of message AboutRequest does not match the default value (About)
        [System.ServiceModel.OperationContractAttribute(Action="http://services.agresso.com/ProjectService/Project/About", ReplyAction="*")]
        AboutResponse About(AboutRequest request);
        
        [System.ServiceModel.OperationContractAttribute(Action="http://services.agresso.com/ProjectService/Project/About", ReplyAction="*")]
        System.Threading.Tasks.Task<AboutResponse> AboutAsync(AboutRequest request);
    }
}
