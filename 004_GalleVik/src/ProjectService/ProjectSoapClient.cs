/*
 * Exposes a SOAP project service as a WCF client whose methods read, create and update projects
 * and their related records. Every operation takes the same path: a public wrapper copies its
 * plain arguments into a new request object's Body, casts this to the ProjectSoap contract to
 * reach an explicit interface member, and that member hands the request to the channel that
 * ClientBase supplies. Synchronous wrappers unwrap one result field from the response Body before
 * returning. The Async wrappers return the Task of the whole response message instead. No state is
 * kept beyond what ClientBase holds, so each call builds its own request and the calls have no
 * required order.
 */
namespace GalleVik.ProjectService
{
    using System.CodeDom.Compiler;
    using System.ComponentModel;
    using System.Diagnostics;
    using System.ServiceModel;
    using System.ServiceModel.Channels;
    using System.Threading.Tasks;

    /// <summary>
    /// The contract is implemented twice over: explicit members take and return whole message
    /// objects, and public members take loose arguments and build those messages.
    /// DebuggerStepThrough makes the debugger step over every member of this class, so breakpoints
    /// for a service call have to be set in the calling code.
    /// </summary>
    [DebuggerStepThrough, GeneratedCode("System.ServiceModel", "4.0.0.0")]
    public class ProjectSoapClient : ClientBase<ProjectSoap>, ProjectSoap
    {
        /// <summary>
        /// Relies entirely on the client endpoint section of the application configuration;
        /// ClientBase looks for the endpoint declared for the ProjectSoap contract and throws at
        /// construction if it finds none, or more than one that it cannot choose between.
        /// </summary>
        public ProjectSoapClient()
        {
        }

        /// <summary>
        /// Picks one named endpoint entry from configuration, which is the way to choose when
        /// several endpoints for this contract are declared and the parameterless constructor would
        /// refuse to guess.
        /// </summary>
        public ProjectSoapClient(string endpointConfigurationName) : base(endpointConfigurationName)
        {
        }

        /// <summary>
        /// Binding and behaviours still come from the named configuration entry, but its address is
        /// replaced by this URI string, so one configuration entry can point at different servers.
        /// </summary>
        public ProjectSoapClient(string endpointConfigurationName, string remoteAddress) : base(endpointConfigurationName, remoteAddress)
        {
        }

        /// <summary>
        /// Same as the string overload, except the address arrives as an EndpointAddress, which can
        /// carry an identity and address headers besides the plain URI.
        /// </summary>
        public ProjectSoapClient(string endpointConfigurationName, EndpointAddress remoteAddress) : base(endpointConfigurationName, remoteAddress)
        {
        }

        /// <summary>
        /// Builds the endpoint wholly in code and reads nothing from configuration, so the binding
        /// passed here has to match what the service side expects on its own.
        /// </summary>
        public ProjectSoapClient(Binding binding, EndpointAddress remoteAddress) : base(binding, remoteAddress)
        {
        }

        /// <summary>
        /// EditorBrowsable Advanced hides these message-level members from default IntelliSense, so
        /// callers are shown the argument-style wrappers first; the message form stays reachable
        /// through a ProjectSoap reference.
        /// </summary>
        [EditorBrowsable(EditorBrowsableState.Advanced)]
        GetProjectResponse ProjectSoap.GetProject(GetProjectRequest request)
        {
            // Channel is the proxy ClientBase creates for the contract; the first call opens the
            // client if it was not opened yet, and after a channel fault this and every later call
            // on the same instance fail, so a faulted client gets replaced rather than reused.
            return this.Channel.GetProject(request);
        }

        /// <summary>
        /// Returns the bare ProjectObject, not a response wrapper. mainRecordOnly is not inspected
        /// here; it is only copied into the request body and any effect it has is applied by the
        /// service.
        /// </summary>
        public ProjectObject GetProject(string company, string project, bool mainRecordOnly, WSCredentials credentials)
        {
            // A new request per call means no Body is shared between calls, including concurrent
            // ones made on the same client instance.
            GetProjectRequest request = new GetProjectRequest();
            // Body has to be assigned before the field writes below, since each of them goes
            // through request.Body.
            request.Body = new GetProjectRequestBody();
            request.Body.company = company;
            request.Body.project = project;
            request.Body.mainRecordOnly = mainRecordOnly;
            // credentials travels inside the message body of each operation rather than in a
            // transport or message header, so every call has to be handed it again.
            request.Body.credentials = credentials;
            // The cast is required because an explicit interface member can only be reached
            // through the interface type; without it the call would not bind to the message-level
            // GetProject. Only GetProjectResult is read from the response Body.
            return ((ProjectSoap) this).GetProject(request).Body.GetProjectResult;
        }

        /// <summary>
        /// Returns the channel's task directly without awaiting it, so a fault raised by the
        /// service surfaces when the caller awaits the task or reads its Result.
        /// </summary>
        [EditorBrowsable(EditorBrowsableState.Advanced)]
        Task<GetProjectResponse> ProjectSoap.GetProjectAsync(GetProjectRequest request)
        {
            return this.Channel.GetProjectAsync(request);
        }

        /// <summary>
        /// Unlike GetProject this returns the task of the whole GetProjectResponse, so after
        /// awaiting, the caller reads Body.GetProjectResult to get the ProjectObject.
        /// </summary>
        public Task<GetProjectResponse> GetProjectAsync(string company, string project, bool mainRecordOnly, WSCredentials credentials)
        {
            // The request is built synchronously on the calling thread before any task exists, so
            // argument copying is done by the time this method returns.
            GetProjectRequest request = new GetProjectRequest();
            request.Body = new GetProjectRequestBody();
            request.Body.company = company;
            request.Body.project = project;
            request.Body.mainRecordOnly = mainRecordOnly;
            request.Body.credentials = credentials;
            // No async keyword and no await: the task from the explicit member is passed through
            // unchanged, so no state machine is created here and context capture is left to the
            // caller.
            return ((ProjectSoap) this).GetProjectAsync(request);
        }

        [EditorBrowsable(EditorBrowsableState.Advanced)]
        GetProjectsResponse ProjectSoap.GetProjects(GetProjectsRequest request)
        {
            // Sends the whole GetProjectsRequest message, Body included, through the channel as
            // one operation.
            return this.Channel.GetProjects(request);
        }

        /// <summary>
        /// filter is a ProjectUnitType, the same type UpdateProject sends as its data; it is copied
        /// into the body as given, and an array of ProjectObject comes back.
        /// </summary>
        public ProjectObject[] GetProjects(ProjectUnitType filter, bool mainRecordOnly, WSCredentials credentials)
        {
            GetProjectsRequest request = new GetProjectsRequest();
            request.Body = new GetProjectsRequestBody();
            request.Body.filter = filter;
            request.Body.mainRecordOnly = mainRecordOnly;
            request.Body.credentials = credentials;
            // Only GetProjectsResult is read from the response Body, so callers of this overload
            // get the array and never see the response message.
            return ((ProjectSoap) this).GetProjects(request).Body.GetProjectsResult;
        }

        [EditorBrowsable(EditorBrowsableState.Advanced)]
        Task<GetProjectsResponse> ProjectSoap.GetProjectsAsync(GetProjectsRequest request)
        {
            return this.Channel.GetProjectsAsync(request);
        }

        /// <summary>
        /// Builds the same body as GetProjects; after awaiting, the caller reads
        /// Body.GetProjectsResult from the GetProjectsResponse to reach the array.
        /// </summary>
        public Task<GetProjectsResponse> GetProjectsAsync(ProjectUnitType filter, bool mainRecordOnly, WSCredentials credentials)
        {
            GetProjectsRequest request = new GetProjectsRequest();
            request.Body = new GetProjectsRequestBody();
            request.Body.filter = filter;
            request.Body.mainRecordOnly = mainRecordOnly;
            request.Body.credentials = credentials;
            // The returned task belongs to the channel call, so cancelling or timing it out is
            // governed by the client's configured timeouts rather than by anything here.
            return ((ProjectSoap) this).GetProjectsAsync(request);
        }

        [EditorBrowsable(EditorBrowsableState.Advanced)]
        GetProjectAndIncludeNewOnWorkflowResponse ProjectSoap.GetProjectAndIncludeNewOnWorkflow(GetProjectAndIncludeNewOnWorkflowRequest request)
        {
            // Forwards to its own service operation, separate from GetProject, even though the
            // body fields carried are the same four.
            return this.Channel.GetProjectAndIncludeNewOnWorkflow(request);
        }

        /// <summary>
        /// Takes the same four arguments as GetProject but sends them as a different request type
        /// and returns a ProjectResponse instead of a bare ProjectObject, so the two are not
        /// interchangeable.
        /// </summary>
        public ProjectResponse GetProjectAndIncludeNewOnWorkflow(string company, string project, bool mainRecordOnly, WSCredentials credentials)
        {
            GetProjectAndIncludeNewOnWorkflowRequest request = new GetProjectAndIncludeNewOnWorkflowRequest();
            request.Body = new GetProjectAndIncludeNewOnWorkflowRequestBody();
            request.Body.company = company;
            request.Body.project = project;
            request.Body.mainRecordOnly = mainRecordOnly;
            request.Body.credentials = credentials;
            // The value returned is the GetProjectAndIncludeNewOnWorkflowResult field of the
            // response Body.
            return ((ProjectSoap) this).GetProjectAndIncludeNewOnWorkflow(request).Body.GetProjectAndIncludeNewOnWorkflowResult;
        }

        [EditorBrowsable(EditorBrowsableState.Advanced)]
        Task<GetProjectAndIncludeNewOnWorkflowResponse> ProjectSoap.GetProjectAndIncludeNewOnWorkflowAsync(GetProjectAndIncludeNewOnWorkflowRequest request)
        {
            return this.Channel.GetProjectAndIncludeNewOnWorkflowAsync(request);
        }

        /// <summary>
        /// After awaiting, the ProjectResponse sits in Body.GetProjectAndIncludeNewOnWorkflowResult
        /// of the returned message.
        /// </summary>
        public Task<GetProjectAndIncludeNewOnWorkflowResponse> GetProjectAndIncludeNewOnWorkflowAsync(string company, string project, bool mainRecordOnly, WSCredentials credentials)
        {
            GetProjectAndIncludeNewOnWorkflowRequest request = new GetProjectAndIncludeNewOnWorkflowRequest();
            request.Body = new GetProjectAndIncludeNewOnWorkflowRequestBody();
            request.Body.company = company;
            request.Body.project = project;
            request.Body.mainRecordOnly = mainRecordOnly;
            request.Body.credentials = credentials;
            return ((ProjectSoap) this).GetProjectAndIncludeNewOnWorkflowAsync(request);
        }

        [EditorBrowsable(EditorBrowsableState.Advanced)]
        CreateProjectResponse ProjectSoap.CreateProject(CreateProjectRequest request)
        {
            return this.Channel.CreateProject(request);
        }

        /// <summary>
        /// Sends one ProjectObject; includeDataInResponse is copied into the body unchanged and the
        /// ProjectResponse is read from CreateProjectResult whatever that flag held.
        /// </summary>
        public ProjectResponse CreateProject(ProjectObject project, bool includeDataInResponse, WSCredentials credentials)
        {
            CreateProjectRequest request = new CreateProjectRequest();
            request.Body = new CreateProjectRequestBody();
            request.Body.project = project;
            request.Body.includeDataInResponse = includeDataInResponse;
            request.Body.credentials = credentials;
            return ((ProjectSoap) this).CreateProject(request).Body.CreateProjectResult;
        }

        [EditorBrowsable(EditorBrowsableState.Advanced)]
        Task<CreateProjectResponse> ProjectSoap.CreateProjectAsync(CreateProjectRequest request)
        {
            return this.Channel.CreateProjectAsync(request);
        }

        /// <summary>
        /// Same body as CreateProject; the caller reads Body.CreateProjectResult from the awaited
        /// CreateProjectResponse.
        /// </summary>
        public Task<CreateProjectResponse> CreateProjectAsync(ProjectObject project, bool includeDataInResponse, WSCredentials credentials)
        {
            CreateProjectRequest request = new CreateProjectRequest();
            request.Body = new CreateProjectRequestBody();
            request.Body.project = project;
            request.Body.includeDataInResponse = includeDataInResponse;
            request.Body.credentials = credentials;
            return ((ProjectSoap) this).CreateProjectAsync(request);
        }

        [EditorBrowsable(EditorBrowsableState.Advanced)]
        CreateProjectsResponse ProjectSoap.CreateProjects(CreateProjectsRequest request)
        {
            return this.Channel.CreateProjects(request);
        }

        /// <summary>
        /// The whole array goes out in one request and one ProjectResponse comes back for the
        /// batch, not one per element; nothing here checks the array, so a null or empty array is
        /// sent as given.
        /// </summary>
        public ProjectResponse CreateProjects(ProjectObject[] projects, bool includeDataInResponse, WSCredentials credentials)
        {
            CreateProjectsRequest request = new CreateProjectsRequest();
            request.Body = new CreateProjectsRequestBody();
            request.Body.projects = projects;
            request.Body.includeDataInResponse = includeDataInResponse;
            request.Body.credentials = credentials;
            return ((ProjectSoap) this).CreateProjects(request).Body.CreateProjectsResult;
        }

        [EditorBrowsable(EditorBrowsableState.Advanced)]
        Task<CreateProjectsResponse> ProjectSoap.CreateProjectsAsync(CreateProjectsRequest request)
        {
            return this.Channel.CreateProjectsAsync(request);
        }

        /// <summary>
        /// One task covers the whole batch; awaiting it yields a single CreateProjectsResponse
        /// whose Body.CreateProjectsResult covers all elements sent.
        /// </summary>
        public Task<CreateProjectsResponse> CreateProjectsAsync(ProjectObject[] projects, bool includeDataInResponse, WSCredentials credentials)
        {
            CreateProjectsRequest request = new CreateProjectsRequest();
            request.Body = new CreateProjectsRequestBody();
            request.Body.projects = projects;
            request.Body.includeDataInResponse = includeDataInResponse;
            request.Body.credentials = credentials;
            return ((ProjectSoap) this).CreateProjectsAsync(request);
        }

        [EditorBrowsable(EditorBrowsableState.Advanced)]
        UpdateProjectResponse ProjectSoap.UpdateProject(UpdateProjectRequest request)
        {
            return this.Channel.UpdateProject(request);
        }

        /// <summary>
        /// Takes a ProjectUnitType, not the ProjectObject that CreateProject sends. ignoreBlanks
        /// appears only here and in UpdateFlexiFields; both flags are copied into the body
        /// unchanged.
        /// </summary>
        public ProjectResponse UpdateProject(ProjectUnitType project, bool ignoreBlanks, bool includeDataInResponse, WSCredentials credentials)
        {
            UpdateProjectRequest request = new UpdateProjectRequest();
            request.Body = new UpdateProjectRequestBody();
            request.Body.project = project;
            request.Body.ignoreBlanks = ignoreBlanks;
            request.Body.includeDataInResponse = includeDataInResponse;
            request.Body.credentials = credentials;
            // The ProjectResponse returned is the UpdateProjectResult field of the response Body.
            return ((ProjectSoap) this).UpdateProject(request).Body.UpdateProjectResult;
        }

        [EditorBrowsable(EditorBrowsableState.Advanced)]
        Task<UpdateProjectResponse> ProjectSoap.UpdateProjectAsync(UpdateProjectRequest request)
        {
            return this.Channel.UpdateProjectAsync(request);
        }

        /// <summary>
        /// Same argument order as UpdateProject, ignoreBlanks before includeDataInResponse; after
        /// awaiting, the result is in Body.UpdateProjectResult.
        /// </summary>
        public Task<UpdateProjectResponse> UpdateProjectAsync(ProjectUnitType project, bool ignoreBlanks, bool includeDataInResponse, WSCredentials credentials)
        {
            UpdateProjectRequest request = new UpdateProjectRequest();
            request.Body = new UpdateProjectRequestBody();
            request.Body.project = project;
            request.Body.ignoreBlanks = ignoreBlanks;
            request.Body.includeDataInResponse = includeDataInResponse;
            request.Body.credentials = credentials;
            return ((ProjectSoap) this).UpdateProjectAsync(request);
        }

        [EditorBrowsable(EditorBrowsableState.Advanced)]
        ProjectExistsResponse ProjectSoap.ProjectExists(ProjectExistsRequest request)
        {
            return this.Channel.ProjectExists(request);
        }

        /// <summary>
        /// Returns a plain bool taken from ProjectExistsResult; unlike the readers above it carries
        /// no mainRecordOnly flag, since only company and project identify what is asked about.
        /// </summary>
        public bool ProjectExists(string company, string project, WSCredentials credentials)
        {
            ProjectExistsRequest request = new ProjectExistsRequest();
            request.Body = new ProjectExistsRequestBody();
            request.Body.company = company;
            request.Body.project = project;
            request.Body.credentials = credentials;
            return ((ProjectSoap) this).ProjectExists(request).Body.ProjectExistsResult;
        }

        [EditorBrowsable(EditorBrowsableState.Advanced)]
        Task<ProjectExistsResponse> ProjectSoap.ProjectExistsAsync(ProjectExistsRequest request)
        {
            return this.Channel.ProjectExistsAsync(request);
        }

        /// <summary>
        /// The awaited ProjectExistsResponse holds the bool in Body.ProjectExistsResult; the task
        /// itself does not resolve to a bool.
        /// </summary>
        public Task<ProjectExistsResponse> ProjectExistsAsync(string company, string project, WSCredentials credentials)
        {
            ProjectExistsRequest request = new ProjectExistsRequest();
            request.Body = new ProjectExistsRequestBody();
            request.Body.company = company;
            request.Body.project = project;
            request.Body.credentials = credentials;
            return ((ProjectSoap) this).ProjectExistsAsync(request);
        }

        [EditorBrowsable(EditorBrowsableState.Advanced)]
        AddWorkOrdersResponse ProjectSoap.AddWorkOrders(AddWorkOrdersRequest request)
        {
            return this.Channel.AddWorkOrders(request);
        }

        /// <summary>
        /// The work orders go out without a separate company or project argument, so anything
        /// linking them to a project has to be carried inside each WorkOrderUnitType.
        /// </summary>
        public ProjectResponse AddWorkOrders(WorkOrderUnitType[] workOrders, bool includeDataInResponse, WSCredentials credentials)
        {
            AddWorkOrdersRequest request = new AddWorkOrdersRequest();
            request.Body = new AddWorkOrdersRequestBody();
            request.Body.workOrders = workOrders;
            request.Body.includeDataInResponse = includeDataInResponse;
            request.Body.credentials = credentials;
            return ((ProjectSoap) this).AddWorkOrders(request).Body.AddWorkOrdersResult;
        }

        [EditorBrowsable(EditorBrowsableState.Advanced)]
        Task<AddWorkOrdersResponse> ProjectSoap.AddWorkOrdersAsync(AddWorkOrdersRequest request)
        {
            return this.Channel.AddWorkOrdersAsync(request);
        }

        /// <summary>
        /// Same body as AddWorkOrders; the caller reads Body.AddWorkOrdersResult after awaiting.
        /// </summary>
        public Task<AddWorkOrdersResponse> AddWorkOrdersAsync(WorkOrderUnitType[] workOrders, bool includeDataInResponse, WSCredentials credentials)
        {
            AddWorkOrdersRequest request = new AddWorkOrdersRequest();
            request.Body = new AddWorkOrdersRequestBody();
            request.Body.workOrders = workOrders;
            request.Body.includeDataInResponse = includeDataInResponse;
            request.Body.credentials = credentials;
            return ((ProjectSoap) this).AddWorkOrdersAsync(request);
        }

        [EditorBrowsable(EditorBrowsableState.Advanced)]
        UpdateWorkOrdersResponse ProjectSoap.UpdateWorkOrders(UpdateWorkOrdersRequest request)
        {
            return this.Channel.UpdateWorkOrders(request);
        }

        /// <summary>
        /// Argument list and body layout match AddWorkOrders exactly; only the request type, and so
        /// the service operation, differs, so calling the wrong one of the pair sends the same data
        /// to the other operation.
        /// </summary>
        public ProjectResponse UpdateWorkOrders(WorkOrderUnitType[] workOrders, bool includeDataInResponse, WSCredentials credentials)
        {
            UpdateWorkOrdersRequest request = new UpdateWorkOrdersRequest();
            request.Body = new UpdateWorkOrdersRequestBody();
            request.Body.workOrders = workOrders;
            request.Body.includeDataInResponse = includeDataInResponse;
            request.Body.credentials = credentials;
            return ((ProjectSoap) this).UpdateWorkOrders(request).Body.UpdateWorkOrdersResult;
        }

        [EditorBrowsable(EditorBrowsableState.Advanced)]
        Task<UpdateWorkOrdersResponse> ProjectSoap.UpdateWorkOrdersAsync(UpdateWorkOrdersRequest request)
        {
            return this.Channel.UpdateWorkOrdersAsync(request);
        }

        /// <summary>
        /// Builds the same body as UpdateWorkOrders and returns the channel's task; the result is
        /// in Body.UpdateWorkOrdersResult.
        /// </summary>
        public Task<UpdateWorkOrdersResponse> UpdateWorkOrdersAsync(WorkOrderUnitType[] workOrders, bool includeDataInResponse, WSCredentials credentials)
        {
            UpdateWorkOrdersRequest request = new UpdateWorkOrdersRequest();
            request.Body = new UpdateWorkOrdersRequestBody();
            request.Body.workOrders = workOrders;
            request.Body.includeDataInResponse = includeDataInResponse;
            request.Body.credentials = credentials;
            return ((ProjectSoap) this).UpdateWorkOrdersAsync(request);
        }

        [EditorBrowsable(EditorBrowsableState.Advanced)]
        AddActivitiesResponse ProjectSoap.AddActivities(AddActivitiesRequest request)
        {
            return this.Channel.AddActivities(request);
        }

        /// <summary>
        /// Sends the activities array in one request with the includeDataInResponse flag and
        /// credentials; like the work order methods it takes no company or project argument.
        /// </summary>
        public ProjectResponse AddActivities(ActivityUnitType[] activities, bool includeDataInResponse, WSCredentials credentials)
        {
            AddActivitiesRequest request = new AddActivitiesRequest();
            request.Body = new AddActivitiesRequestBody();
            request.Body.activities = activities;
            request.Body.includeDataInResponse = includeDataInResponse;
            request.Body.credentials = credentials;
            return ((ProjectSoap) this).AddActivities(request).Body.AddActivitiesResult;
        }

        [EditorBrowsable(EditorBrowsableState.Advanced)]
        Task<AddActivitiesResponse> ProjectSoap.AddActivitiesAsync(AddActivitiesRequest request)
        {
            return this.Channel.AddActivitiesAsync(request);
        }

        /// <summary>
        /// Async counterpart of AddActivities; after awaiting, the ProjectResponse is in
        /// Body.AddActivitiesResult.
        /// </summary>
        public Task<AddActivitiesResponse> AddActivitiesAsync(ActivityUnitType[] activities, bool includeDataInResponse, WSCredentials credentials)
        {
            AddActivitiesRequest request = new AddActivitiesRequest();
            request.Body = new AddActivitiesRequestBody();
            request.Body.activities = activities;
            request.Body.includeDataInResponse = includeDataInResponse;
            request.Body.credentials = credentials;
            return ((ProjectSoap) this).AddActivitiesAsync(request);
        }

        [EditorBrowsable(EditorBrowsableState.Advanced)]
        UpdateActivitiesResponse ProjectSoap.UpdateActivities(UpdateActivitiesRequest request)
        {
            return this.Channel.UpdateActivities(request);
        }

        /// <summary>
        /// Mirrors AddActivities field for field but targets the update operation, so the
        /// distinction between adding and updating rests on which method is called.
        /// </summary>
        public ProjectResponse UpdateActivities(ActivityUnitType[] activities, bool includeDataInResponse, WSCredentials credentials)
        {
            UpdateActivitiesRequest request = new UpdateActivitiesRequest();
            request.Body = new UpdateActivitiesRequestBody();
            request.Body.activities = activities;
            request.Body.includeDataInResponse = includeDataInResponse;
            request.Body.credentials = credentials;
            return ((ProjectSoap) this).UpdateActivities(request).Body.UpdateActivitiesResult;
        }

        [EditorBrowsable(EditorBrowsableState.Advanced)]
        Task<UpdateActivitiesResponse> ProjectSoap.UpdateActivitiesAsync(UpdateActivitiesRequest request)
        {
            return this.Channel.UpdateActivitiesAsync(request);
        }

        /// <summary>
        /// The returned task completes with UpdateActivitiesResponse; Body.UpdateActivitiesResult
        /// holds the ProjectResponse.
        /// </summary>
        public Task<UpdateActivitiesResponse> UpdateActivitiesAsync(ActivityUnitType[] activities, bool includeDataInResponse, WSCredentials credentials)
        {
            UpdateActivitiesRequest request = new UpdateActivitiesRequest();
            request.Body = new UpdateActivitiesRequestBody();
            request.Body.activities = activities;
            request.Body.includeDataInResponse = includeDataInResponse;
            request.Body.credentials = credentials;
            return ((ProjectSoap) this).UpdateActivitiesAsync(request);
        }

        [EditorBrowsable(EditorBrowsableState.Advanced)]
        AddConnectionsResponse ProjectSoap.AddConnections(AddConnectionsRequest request)
        {
            return this.Channel.AddConnections(request);
        }

        /// <summary>
        /// Sends ConnectUnitType entries as one array; the ProjectResponse comes from
        /// AddConnectionsResult.
        /// </summary>
        public ProjectResponse AddConnections(ConnectUnitType[] connections, bool includeDataInResponse, WSCredentials credentials)
        {
            AddConnectionsRequest request = new AddConnectionsRequest();
            request.Body = new AddConnectionsRequestBody();
            request.Body.connections = connections;
            request.Body.includeDataInResponse = includeDataInResponse;
            request.Body.credentials = credentials;
            return ((ProjectSoap) this).AddConnections(request).Body.AddConnectionsResult;
        }

        [EditorBrowsable(EditorBrowsableState.Advanced)]
        Task<AddConnectionsResponse> ProjectSoap.AddConnectionsAsync(AddConnectionsRequest request)
        {
            return this.Channel.AddConnectionsAsync(request);
        }

        /// <summary>
        /// Same body as AddConnections; the caller unwraps Body.AddConnectionsResult after
        /// awaiting.
        /// </summary>
        public Task<AddConnectionsResponse> AddConnectionsAsync(ConnectUnitType[] connections, bool includeDataInResponse, WSCredentials credentials)
        {
            AddConnectionsRequest request = new AddConnectionsRequest();
            request.Body = new AddConnectionsRequestBody();
            request.Body.connections = connections;
            request.Body.includeDataInResponse = includeDataInResponse;
            request.Body.credentials = credentials;
            return ((ProjectSoap) this).AddConnectionsAsync(request);
        }

        [EditorBrowsable(EditorBrowsableState.Advanced)]
        UpdateConnectionsResponse ProjectSoap.UpdateConnections(UpdateConnectionsRequest request)
        {
            return this.Channel.UpdateConnections(request);
        }

        /// <summary>
        /// Same layout as AddConnections, sent to the update operation and read from
        /// UpdateConnectionsResult.
        /// </summary>
        public ProjectResponse UpdateConnections(ConnectUnitType[] connections, bool includeDataInResponse, WSCredentials credentials)
        {
            UpdateConnectionsRequest request = new UpdateConnectionsRequest();
            request.Body = new UpdateConnectionsRequestBody();
            request.Body.connections = connections;
            request.Body.includeDataInResponse = includeDataInResponse;
            request.Body.credentials = credentials;
            return ((ProjectSoap) this).UpdateConnections(request).Body.UpdateConnectionsResult;
        }

        [EditorBrowsable(EditorBrowsableState.Advanced)]
        Task<UpdateConnectionsResponse> ProjectSoap.UpdateConnectionsAsync(UpdateConnectionsRequest request)
        {
            return this.Channel.UpdateConnectionsAsync(request);
        }

        /// <summary>
        /// Async counterpart of UpdateConnections, returning the whole response message task.
        /// </summary>
        public Task<UpdateConnectionsResponse> UpdateConnectionsAsync(ConnectUnitType[] connections, bool includeDataInResponse, WSCredentials credentials)
        {
            UpdateConnectionsRequest request = new UpdateConnectionsRequest();
            request.Body = new UpdateConnectionsRequestBody();
            request.Body.connections = connections;
            request.Body.includeDataInResponse = includeDataInResponse;
            request.Body.credentials = credentials;
            return ((ProjectSoap) this).UpdateConnectionsAsync(request);
        }

        [EditorBrowsable(EditorBrowsableState.Advanced)]
        AddPercentageCompleteResponse ProjectSoap.AddPercentageComplete(AddPercentageCompleteRequest request)
        {
            return this.Channel.AddPercentageComplete(request);
        }

        /// <summary>
        /// Takes a single CompleteUnitType, not an array, so one call sends one completion record;
        /// the result is AddPercentageCompleteResult.
        /// </summary>
        public ProjectResponse AddPercentageComplete(CompleteUnitType complete, bool includeDataInResponse, WSCredentials credentials)
        {
            AddPercentageCompleteRequest request = new AddPercentageCompleteRequest();
            request.Body = new AddPercentageCompleteRequestBody();
            request.Body.complete = complete;
            request.Body.includeDataInResponse = includeDataInResponse;
            request.Body.credentials = credentials;
            return ((ProjectSoap) this).AddPercentageComplete(request).Body.AddPercentageCompleteResult;
        }

        [EditorBrowsable(EditorBrowsableState.Advanced)]
        Task<AddPercentageCompleteResponse> ProjectSoap.AddPercentageCompleteAsync(AddPercentageCompleteRequest request)
        {
            return this.Channel.AddPercentageCompleteAsync(request);
        }

        /// <summary>
        /// Async form of AddPercentageComplete; after awaiting, read
        /// Body.AddPercentageCompleteResult.
        /// </summary>
        public Task<AddPercentageCompleteResponse> AddPercentageCompleteAsync(CompleteUnitType complete, bool includeDataInResponse, WSCredentials credentials)
        {
            AddPercentageCompleteRequest request = new AddPercentageCompleteRequest();
            request.Body = new AddPercentageCompleteRequestBody();
            request.Body.complete = complete;
            request.Body.includeDataInResponse = includeDataInResponse;
            request.Body.credentials = credentials;
            return ((ProjectSoap) this).AddPercentageCompleteAsync(request);
        }

        [EditorBrowsable(EditorBrowsableState.Advanced)]
        UpdatePercentageCompleteResponse ProjectSoap.UpdatePercentageComplete(UpdatePercentageCompleteRequest request)
        {
            return this.Channel.UpdatePercentageComplete(request);
        }

        /// <summary>
        /// Same single-record body as AddPercentageComplete, sent to the update operation instead.
        /// </summary>
        public ProjectResponse UpdatePercentageComplete(CompleteUnitType complete, bool includeDataInResponse, WSCredentials credentials)
        {
            UpdatePercentageCompleteRequest request = new UpdatePercentageCompleteRequest();
            request.Body = new UpdatePercentageCompleteRequestBody();
            request.Body.complete = complete;
            request.Body.includeDataInResponse = includeDataInResponse;
            request.Body.credentials = credentials;
            return ((ProjectSoap) this).UpdatePercentageComplete(request).Body.UpdatePercentageCompleteResult;
        }

        [EditorBrowsable(EditorBrowsableState.Advanced)]
        Task<UpdatePercentageCompleteResponse> ProjectSoap.UpdatePercentageCompleteAsync(UpdatePercentageCompleteRequest request)
        {
            return this.Channel.UpdatePercentageCompleteAsync(request);
        }

        /// <summary>
        /// The awaited UpdatePercentageCompleteResponse carries the ProjectResponse in
        /// Body.UpdatePercentageCompleteResult.
        /// </summary>
        public Task<UpdatePercentageCompleteResponse> UpdatePercentageCompleteAsync(CompleteUnitType complete, bool includeDataInResponse, WSCredentials credentials)
        {
            UpdatePercentageCompleteRequest request = new UpdatePercentageCompleteRequest();
            request.Body = new UpdatePercentageCompleteRequestBody();
            request.Body.complete = complete;
            request.Body.includeDataInResponse = includeDataInResponse;
            request.Body.credentials = credentials;
            return ((ProjectSoap) this).UpdatePercentageCompleteAsync(request);
        }

        [EditorBrowsable(EditorBrowsableState.Advanced)]
        AddRelationValuesResponse ProjectSoap.AddRelationValues(AddRelationValuesRequest request)
        {
            return this.Channel.AddRelationValues(request);
        }

        /// <summary>
        /// Sends RelValueUnitType entries under the body field relvalues; the ProjectResponse comes
        /// from AddRelationValuesResult.
        /// </summary>
        public ProjectResponse AddRelationValues(RelValueUnitType[] relvalues, bool includeDataInResponse, WSCredentials credentials)
        {
            AddRelationValuesRequest request = new AddRelationValuesRequest();
            request.Body = new AddRelationValuesRequestBody();
            request.Body.relvalues = relvalues;
            request.Body.includeDataInResponse = includeDataInResponse;
            request.Body.credentials = credentials;
            return ((ProjectSoap) this).AddRelationValues(request).Body.AddRelationValuesResult;
        }

        [EditorBrowsable(EditorBrowsableState.Advanced)]
        Task<AddRelationValuesResponse> ProjectSoap.AddRelationValuesAsync(AddRelationValuesRequest request)
        {
            return this.Channel.AddRelationValuesAsync(request);
        }

        /// <summary>
        /// Async counterpart of AddRelationValues; after awaiting, read
        /// Body.AddRelationValuesResult.
        /// </summary>
        public Task<AddRelationValuesResponse> AddRelationValuesAsync(RelValueUnitType[] relvalues, bool includeDataInResponse, WSCredentials credentials)
        {
            AddRelationValuesRequest request = new AddRelationValuesRequest();
            request.Body = new AddRelationValuesRequestBody();
            request.Body.relvalues = relvalues;
            request.Body.includeDataInResponse = includeDataInResponse;
            request.Body.credentials = credentials;
            return ((ProjectSoap) this).AddRelationValuesAsync(request);
        }

        [EditorBrowsable(EditorBrowsableState.Advanced)]
        UpdateRelationValuesResponse ProjectSoap.UpdateRelationValues(UpdateRelationValuesRequest request)
        {
            return this.Channel.UpdateRelationValues(request);
        }

        /// <summary>
        /// Same layout as AddRelationValues, sent to the update operation and read from
        /// UpdateRelationValuesResult.
        /// </summary>
        public ProjectResponse UpdateRelationValues(RelValueUnitType[] relvalues, bool includeDataInResponse, WSCredentials credentials)
        {
            UpdateRelationValuesRequest request = new UpdateRelationValuesRequest();
            request.Body = new UpdateRelationValuesRequestBody();
            request.Body.relvalues = relvalues;
            request.Body.includeDataInResponse = includeDataInResponse;
            request.Body.credentials = credentials;
            return ((ProjectSoap) this).UpdateRelationValues(request).Body.UpdateRelationValuesResult;
        }

        [EditorBrowsable(EditorBrowsableState.Advanced)]
        Task<UpdateRelationValuesResponse> ProjectSoap.UpdateRelationValuesAsync(UpdateRelationValuesRequest request)
        {
            return this.Channel.UpdateRelationValuesAsync(request);
        }

        /// <summary>
        /// Returns the channel task for UpdateRelationValues; the caller unwraps
        /// Body.UpdateRelationValuesResult.
        /// </summary>
        public Task<UpdateRelationValuesResponse> UpdateRelationValuesAsync(RelValueUnitType[] relvalues, bool includeDataInResponse, WSCredentials credentials)
        {
            UpdateRelationValuesRequest request = new UpdateRelationValuesRequest();
            request.Body = new UpdateRelationValuesRequestBody();
            request.Body.relvalues = relvalues;
            request.Body.includeDataInResponse = includeDataInResponse;
            request.Body.credentials = credentials;
            return ((ProjectSoap) this).UpdateRelationValuesAsync(request);
        }

        [EditorBrowsable(EditorBrowsableState.Advanced)]
        UpdateInvoiceInformationResponse ProjectSoap.UpdateInvoiceInformation(UpdateInvoiceInformationRequest request)
        {
            return this.Channel.UpdateInvoiceInformation(request);
        }

        /// <summary>
        /// Takes one InvInfoUnitType rather than an array, and this client has only an update
        /// operation for invoice information, with no add counterpart.
        /// </summary>
        public ProjectResponse UpdateInvoiceInformation(InvInfoUnitType invInfo, bool includeDataInResponse, WSCredentials credentials)
        {
            UpdateInvoiceInformationRequest request = new UpdateInvoiceInformationRequest();
            request.Body = new UpdateInvoiceInformationRequestBody();
            request.Body.invInfo = invInfo;
            request.Body.includeDataInResponse = includeDataInResponse;
            request.Body.credentials = credentials;
            return ((ProjectSoap) this).UpdateInvoiceInformation(request).Body.UpdateInvoiceInformationResult;
        }

        [EditorBrowsable(EditorBrowsableState.Advanced)]
        Task<UpdateInvoiceInformationResponse> ProjectSoap.UpdateInvoiceInformationAsync(UpdateInvoiceInformationRequest request)
        {
            return this.Channel.UpdateInvoiceInformationAsync(request);
        }

        /// <summary>
        /// The awaited response holds the ProjectResponse in Body.UpdateInvoiceInformationResult.
        /// </summary>
        public Task<UpdateInvoiceInformationResponse> UpdateInvoiceInformationAsync(InvInfoUnitType invInfo, bool includeDataInResponse, WSCredentials credentials)
        {
            UpdateInvoiceInformationRequest request = new UpdateInvoiceInformationRequest();
            request.Body = new UpdateInvoiceInformationRequestBody();
            request.Body.invInfo = invInfo;
            request.Body.includeDataInResponse = includeDataInResponse;
            request.Body.credentials = credentials;
            return ((ProjectSoap) this).UpdateInvoiceInformationAsync(request);
        }

        [EditorBrowsable(EditorBrowsableState.Advanced)]
        AddProjectInformationResponse ProjectSoap.AddProjectInformation(AddProjectInformationRequest request)
        {
            return this.Channel.AddProjectInformation(request);
        }

        /// <summary>
        /// Sends ProjectInfoUnitType entries under the body field projectinfos in one request; the
        /// result is AddProjectInformationResult.
        /// </summary>
        public ProjectResponse AddProjectInformation(ProjectInfoUnitType[] projectinfos, bool includeDataInResponse, WSCredentials credentials)
        {
            AddProjectInformationRequest request = new AddProjectInformationRequest();
            request.Body = new AddProjectInformationRequestBody();
            request.Body.projectinfos = projectinfos;
            request.Body.includeDataInResponse = includeDataInResponse;
            request.Body.credentials = credentials;
            return ((ProjectSoap) this).AddProjectInformation(request).Body.AddProjectInformationResult;
        }

        [EditorBrowsable(EditorBrowsableState.Advanced)]
        Task<AddProjectInformationResponse> ProjectSoap.AddProjectInformationAsync(AddProjectInformationRequest request)
        {
            return this.Channel.AddProjectInformationAsync(request);
        }

        /// <summary>
        /// Async counterpart of AddProjectInformation; after awaiting, read
        /// Body.AddProjectInformationResult.
        /// </summary>
        public Task<AddProjectInformationResponse> AddProjectInformationAsync(ProjectInfoUnitType[] projectinfos, bool includeDataInResponse, WSCredentials credentials)
        {
            AddProjectInformationRequest request = new AddProjectInformationRequest();
            request.Body = new AddProjectInformationRequestBody();
            request.Body.projectinfos = projectinfos;
            request.Body.includeDataInResponse = includeDataInResponse;
            request.Body.credentials = credentials;
            return ((ProjectSoap) this).AddProjectInformationAsync(request);
        }

        [EditorBrowsable(EditorBrowsableState.Advanced)]
        UpdateProjectInformationResponse ProjectSoap.UpdateProjectInformation(UpdateProjectInformationRequest request)
        {
            return this.Channel.UpdateProjectInformation(request);
        }

        /// <summary>
        /// Same layout as AddProjectInformation, sent to the update operation and read from
        /// UpdateProjectInformationResult.
        /// </summary>
        public ProjectResponse UpdateProjectInformation(ProjectInfoUnitType[] projectinfos, bool includeDataInResponse, WSCredentials credentials)
        {
            UpdateProjectInformationRequest request = new UpdateProjectInformationRequest();
            request.Body = new UpdateProjectInformationRequestBody();
            request.Body.projectinfos = projectinfos;
            request.Body.includeDataInResponse = includeDataInResponse;
            request.Body.credentials = credentials;
            return ((ProjectSoap) this).UpdateProjectInformation(request).Body.UpdateProjectInformationResult;
        }

        [EditorBrowsable(EditorBrowsableState.Advanced)]
        Task<UpdateProjectInformationResponse> ProjectSoap.UpdateProjectInformationAsync(UpdateProjectInformationRequest request)
        {
            return this.Channel.UpdateProjectInformationAsync(request);
        }

        /// <summary>
        /// Returns the channel task; Body.UpdateProjectInformationResult holds the ProjectResponse
        /// once it completes.
        /// </summary>
        public Task<UpdateProjectInformationResponse> UpdateProjectInformationAsync(ProjectInfoUnitType[] projectinfos, bool includeDataInResponse, WSCredentials credentials)
        {
            UpdateProjectInformationRequest request = new UpdateProjectInformationRequest();
            request.Body = new UpdateProjectInformationRequestBody();
            request.Body.projectinfos = projectinfos;
            request.Body.includeDataInResponse = includeDataInResponse;
            request.Body.credentials = credentials;
            return ((ProjectSoap) this).UpdateProjectInformationAsync(request);
        }

        [EditorBrowsable(EditorBrowsableState.Advanced)]
        AddInvoiceRulesResponse ProjectSoap.AddInvoiceRules(AddInvoiceRulesRequest request)
        {
            return this.Channel.AddInvoiceRules(request);
        }

        /// <summary>
        /// Sends InvRuleUnitType entries as one array; the ProjectResponse comes from
        /// AddInvoiceRulesResult.
        /// </summary>
        public ProjectResponse AddInvoiceRules(InvRuleUnitType[] invRules, bool includeDataInResponse, WSCredentials credentials)
        {
            AddInvoiceRulesRequest request = new AddInvoiceRulesRequest();
            request.Body = new AddInvoiceRulesRequestBody();
            request.Body.invRules = invRules;
            request.Body.includeDataInResponse = includeDataInResponse;
            request.Body.credentials = credentials;
            return ((ProjectSoap) this).AddInvoiceRules(request).Body.AddInvoiceRulesResult;
        }

        [EditorBrowsable(EditorBrowsableState.Advanced)]
        Task<AddInvoiceRulesResponse> ProjectSoap.AddInvoiceRulesAsync(AddInvoiceRulesRequest request)
        {
            return this.Channel.AddInvoiceRulesAsync(request);
        }

        /// <summary>
        /// Async form of AddInvoiceRules; the caller reads Body.AddInvoiceRulesResult after
        /// awaiting.
        /// </summary>
        public Task<AddInvoiceRulesResponse> AddInvoiceRulesAsync(InvRuleUnitType[] invRules, bool includeDataInResponse, WSCredentials credentials)
        {
            AddInvoiceRulesRequest request = new AddInvoiceRulesRequest();
            request.Body = new AddInvoiceRulesRequestBody();
            request.Body.invRules = invRules;
            request.Body.includeDataInResponse = includeDataInResponse;
            request.Body.credentials = credentials;
            return ((ProjectSoap) this).AddInvoiceRulesAsync(request);
        }

        [EditorBrowsable(EditorBrowsableState.Advanced)]
        UpdateInvoiceRulesResponse ProjectSoap.UpdateInvoiceRules(UpdateInvoiceRulesRequest request)
        {
            return this.Channel.UpdateInvoiceRules(request);
        }

        /// <summary>
        /// Same layout as AddInvoiceRules, sent to the update operation and read from
        /// UpdateInvoiceRulesResult.
        /// </summary>
        public ProjectResponse UpdateInvoiceRules(InvRuleUnitType[] invRules, bool includeDataInResponse, WSCredentials credentials)
        {
            UpdateInvoiceRulesRequest request = new UpdateInvoiceRulesRequest();
            request.Body = new UpdateInvoiceRulesRequestBody();
            request.Body.invRules = invRules;
            request.Body.includeDataInResponse = includeDataInResponse;
            request.Body.credentials = credentials;
            return ((ProjectSoap) this).UpdateInvoiceRules(request).Body.UpdateInvoiceRulesResult;
        }

        [EditorBrowsable(EditorBrowsableState.Advanced)]
        Task<UpdateInvoiceRulesResponse> ProjectSoap.UpdateInvoiceRulesAsync(UpdateInvoiceRulesRequest request)
        {
            return this.Channel.UpdateInvoiceRulesAsync(request);
        }

        /// <summary>
        /// Returns the task of UpdateInvoiceRulesResponse; unwrap Body.UpdateInvoiceRulesResult
        /// after awaiting.
        /// </summary>
        public Task<UpdateInvoiceRulesResponse> UpdateInvoiceRulesAsync(InvRuleUnitType[] invRules, bool includeDataInResponse, WSCredentials credentials)
        {
            UpdateInvoiceRulesRequest request = new UpdateInvoiceRulesRequest();
            request.Body = new UpdateInvoiceRulesRequestBody();
            request.Body.invRules = invRules;
            request.Body.includeDataInResponse = includeDataInResponse;
            request.Body.credentials = credentials;
            return ((ProjectSoap) this).UpdateInvoiceRulesAsync(request);
        }

        [EditorBrowsable(EditorBrowsableState.Advanced)]
        AddFlexiFieldsResponse ProjectSoap.AddFlexiFields(AddFlexiFieldsRequest request)
        {
            return this.Channel.AddFlexiFields(request);
        }

        /// <summary>
        /// Unlike the other add methods, this one names the target with separate company and
        /// project arguments next to the flexiGroupList array, and all three are copied into the
        /// body.
        /// </summary>
        public ProjectResponse AddFlexiFields(string company, string project, FlexiGroupUnitType[] flexiGroupList, bool includeDataInResponse, WSCredentials credentials)
        {
            AddFlexiFieldsRequest request = new AddFlexiFieldsRequest();
            request.Body = new AddFlexiFieldsRequestBody();
            request.Body.company = company;
            request.Body.project = project;
            request.Body.flexiGroupList = flexiGroupList;
            request.Body.includeDataInResponse = includeDataInResponse;
            request.Body.credentials = credentials;
            return ((ProjectSoap) this).AddFlexiFields(request).Body.AddFlexiFieldsResult;
        }

        [EditorBrowsable(EditorBrowsableState.Advanced)]
        Task<AddFlexiFieldsResponse> ProjectSoap.AddFlexiFieldsAsync(AddFlexiFieldsRequest request)
        {
            return this.Channel.AddFlexiFieldsAsync(request);
        }

        /// <summary>
        /// Builds the same five-field body as AddFlexiFields; after awaiting, read
        /// Body.AddFlexiFieldsResult.
        /// </summary>
        public Task<AddFlexiFieldsResponse> AddFlexiFieldsAsync(string company, string project, FlexiGroupUnitType[] flexiGroupList, bool includeDataInResponse, WSCredentials credentials)
        {
            AddFlexiFieldsRequest request = new AddFlexiFieldsRequest();
            request.Body = new AddFlexiFieldsRequestBody();
            request.Body.company = company;
            request.Body.project = project;
            request.Body.flexiGroupList = flexiGroupList;
            request.Body.includeDataInResponse = includeDataInResponse;
            request.Body.credentials = credentials;
            return ((ProjectSoap) this).AddFlexiFieldsAsync(request);
        }

        [EditorBrowsable(EditorBrowsableState.Advanced)]
        UpdateFlexiFieldsResponse ProjectSoap.UpdateFlexiFields(UpdateFlexiFieldsRequest request)
        {
            return this.Channel.UpdateFlexiFields(request);
        }

        /// <summary>
        /// ignoreBlanks comes after includeDataInResponse here, the reverse of UpdateProject, so
        /// two adjacent bool arguments in swapped order still compile and send the wrong flags;
        /// named arguments avoid that.
        /// </summary>
        public ProjectResponse UpdateFlexiFields(string company, string project, FlexiGroupUnitType[] flexiGroupList, bool includeDataInResponse, bool ignoreBlanks, WSCredentials credentials)
        {
            UpdateFlexiFieldsRequest request = new UpdateFlexiFieldsRequest();
            request.Body = new UpdateFlexiFieldsRequestBody();
            request.Body.company = company;
            request.Body.project = project;
            request.Body.flexiGroupList = flexiGroupList;
            request.Body.includeDataInResponse = includeDataInResponse;
            request.Body.ignoreBlanks = ignoreBlanks;
            request.Body.credentials = credentials;
            // The ProjectResponse returned is the UpdateFlexiFieldsResult field of the response
            // Body.
            return ((ProjectSoap) this).UpdateFlexiFields(request).Body.UpdateFlexiFieldsResult;
        }

        [EditorBrowsable(EditorBrowsableState.Advanced)]
        Task<UpdateFlexiFieldsResponse> ProjectSoap.UpdateFlexiFieldsAsync(UpdateFlexiFieldsRequest request)
        {
            return this.Channel.UpdateFlexiFieldsAsync(request);
        }

        /// <summary>
        /// Keeps the same parameter order as UpdateFlexiFields, with includeDataInResponse before
        /// ignoreBlanks.
        /// </summary>
        public Task<UpdateFlexiFieldsResponse> UpdateFlexiFieldsAsync(string company, string project, FlexiGroupUnitType[] flexiGroupList, bool includeDataInResponse, bool ignoreBlanks, WSCredentials credentials)
        {
            UpdateFlexiFieldsRequest request = new UpdateFlexiFieldsRequest();
            request.Body = new UpdateFlexiFieldsRequestBody();
            request.Body.company = company;
            request.Body.project = project;
            request.Body.flexiGroupList = flexiGroupList;
            request.Body.includeDataInResponse = includeDataInResponse;
            request.Body.ignoreBlanks = ignoreBlanks;
            request.Body.credentials = credentials;
            return ((ProjectSoap) this).UpdateFlexiFieldsAsync(request);
        }

        [EditorBrowsable(EditorBrowsableState.Advanced)]
        AddMilestonesResponse ProjectSoap.AddMilestones(AddMilestonesRequest request)
        {
            return this.Channel.AddMilestones(request);
        }

        /// <summary>
        /// Sends MilestoneUnitType entries as one array; the ProjectResponse comes from
        /// AddMilestonesResult.
        /// </summary>
        public ProjectResponse AddMilestones(MilestoneUnitType[] milestones, bool includeDataInResponse, WSCredentials credentials)
        {
            AddMilestonesRequest request = new AddMilestonesRequest();
            request.Body = new AddMilestonesRequestBody();
            request.Body.milestones = milestones;
            request.Body.includeDataInResponse = includeDataInResponse;
            request.Body.credentials = credentials;
            return ((ProjectSoap) this).AddMilestones(request).Body.AddMilestonesResult;
        }

        [EditorBrowsable(EditorBrowsableState.Advanced)]
        Task<AddMilestonesResponse> ProjectSoap.AddMilestonesAsync(AddMilestonesRequest request)
        {
            return this.Channel.AddMilestonesAsync(request);
        }

        /// <summary>
        /// Async counterpart of AddMilestones; after awaiting, read Body.AddMilestonesResult.
        /// </summary>
        public Task<AddMilestonesResponse> AddMilestonesAsync(MilestoneUnitType[] milestones, bool includeDataInResponse, WSCredentials credentials)
        {
            AddMilestonesRequest request = new AddMilestonesRequest();
            request.Body = new AddMilestonesRequestBody();
            request.Body.milestones = milestones;
            request.Body.includeDataInResponse = includeDataInResponse;
            request.Body.credentials = credentials;
            return ((ProjectSoap) this).AddMilestonesAsync(request);
        }

        [EditorBrowsable(EditorBrowsableState.Advanced)]
        UpdateMilestonesResponse ProjectSoap.UpdateMilestones(UpdateMilestonesRequest request)
        {
            return this.Channel.UpdateMilestones(request);
        }

        /// <summary>
        /// Same layout as AddMilestones, sent to the update operation and read from
        /// UpdateMilestonesResult.
        /// </summary>
        public ProjectResponse UpdateMilestones(MilestoneUnitType[] milestones, bool includeDataInResponse, WSCredentials credentials)
        {
            UpdateMilestonesRequest request = new UpdateMilestonesRequest();
            request.Body = new UpdateMilestonesRequestBody();
            request.Body.milestones = milestones;
            request.Body.includeDataInResponse = includeDataInResponse;
            request.Body.credentials = credentials;
            return ((ProjectSoap) this).UpdateMilestones(request).Body.UpdateMilestonesResult;
        }

        [EditorBrowsable(EditorBrowsableState.Advanced)]
        Task<UpdateMilestonesResponse> ProjectSoap.UpdateMilestonesAsync(UpdateMilestonesRequest request)
        {
            return this.Channel.UpdateMilestonesAsync(request);
        }

        /// <summary>
        /// Returns the task of UpdateMilestonesResponse; Body.UpdateMilestonesResult holds the
        /// ProjectResponse.
        /// </summary>
        public Task<UpdateMilestonesResponse> UpdateMilestonesAsync(MilestoneUnitType[] milestones, bool includeDataInResponse, WSCredentials credentials)
        {
            UpdateMilestonesRequest request = new UpdateMilestonesRequest();
            request.Body = new UpdateMilestonesRequestBody();
            request.Body.milestones = milestones;
            request.Body.includeDataInResponse = includeDataInResponse;
            request.Body.credentials = credentials;
            return ((ProjectSoap) this).UpdateMilestonesAsync(request);
        }

        [EditorBrowsable(EditorBrowsableState.Advanced)]
        AboutResponse ProjectSoap.About(AboutRequest request)
        {
            return this.Channel.About(request);
        }

        /// <summary>
        /// The one operation in this client sent without credentials; it takes no arguments and
        /// returns the string from AboutResult.
        /// </summary>
        public string About()
        {
            AboutRequest request = new AboutRequest();
            // The body is created with no fields set, so the request carries an empty
            // AboutRequestBody.
            request.Body = new AboutRequestBody();
            return ((ProjectSoap) this).About(request).Body.AboutResult;
        }

        [EditorBrowsable(EditorBrowsableState.Advanced)]
        Task<AboutResponse> ProjectSoap.AboutAsync(AboutRequest request)
        {
            return this.Channel.AboutAsync(request);
        }

        /// <summary>
        /// After awaiting, the string is in Body.AboutResult of the AboutResponse; no credentials
        /// are needed here either.
        /// </summary>
        public Task<AboutResponse> AboutAsync()
        {
            AboutRequest request = new AboutRequest();
            request.Body = new AboutRequestBody();
            return ((ProjectSoap) this).AboutAsync(request);
        }
    }
}
