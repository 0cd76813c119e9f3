using System;
using System.Security.Cryptography;
using System.Xml.Serialization;
using System.Runtime.Serialization;
using System.ServiceModel;
using System.Threading.Tasks;


// 
// Koden har genererats av ett verktyg.
// Körtidsversion:4.0.30319.42000
// 
// Ändringar i den här filen kan göra att felaktigt beteende uppstår och kommer att förloras om
// koden genereras på nytt.
// </auto-generated>
#pragma warning disable 1591

namespace IxneTor.Vallera {
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ServiceModel.MessageContractAttribute(WrapperName="UpdateAssignmentRequest07491", WrapperNamespace="http://incit.vallera.eu/service/", IsWrapped=true)]
    public class UpdateAssignmentRequest07491
    {
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace = "http://incit.vallera.eu/", Order = 0)]
        public string AccessObject;

        [System.ServiceModel.MessageBodyMemberAttribute(Namespace = "http://incit.vallera.eu/", Order = 1)]
        public string Administrator;

        [System.ServiceModel.MessageBodyMemberAttribute(Namespace = "http://incit.vallera.eu/", Order = 2)]
        public string AssignmentCode;

        [System.ServiceModel.MessageBodyMemberAttribute(Namespace = "http://incit.vallera.eu/", Order = 3)]
        public IxneTor.Vallera.AssignmentFollower[] AssignmentFollowers;

        [System.ServiceModel.MessageBodyMemberAttribute(Namespace = "http://incit.vallera.eu/", Order = 4)]
        public System.Nullable<System.DateTime> AssignmentStartTime;

        [System.ServiceModel.MessageBodyMemberAttribute(Namespace = "http://incit.vallera.eu/", Order = 5)]
        public System.Nullable<IxneTor.Vallera.AssignmentStatus> AssignmentStatus;

        [System.ServiceModel.MessageBodyMemberAttribute(Namespace = "http://incit.vallera.eu/", Order = 6)]
        public System.Nullable<IxneTor.Vallera.AssignmentEngineAssignmentType> AssignmentType;

        [System.ServiceModel.MessageBodyMemberAttribute(Namespace = "http://incit.vallera.eu/", Order = 7)]
        public string Caption;

        [System.ServiceModel.MessageBodyMemberAttribute(Namespace = "http://incit.vallera.eu/", Order = 8)]
        public string CategoryCaption;

        [System.ServiceModel.MessageBodyMemberAttribute(Namespace = "http://incit.vallera.eu/", Order = 9)]
        public System.Nullable<IxneTor.Vallera.AssignmentEngineMobileStatus> CommunicationStatus;

        [System.ServiceModel.MessageBodyMemberAttribute(Namespace = "http://incit.vallera.eu/", Order = 10)]
        public string CompanyCode;

        [System.ServiceModel.MessageBodyMemberAttribute(Namespace = "http://incit.vallera.eu/", Order = 11)]
        public System.Nullable<byte> ComplaintCount;

        [System.ServiceModel.MessageBodyMemberAttribute(Namespace = "http://incit.vallera.eu/", Order = 12)]
        public string[] ConnectedAssignmentCodes;

        [System.ServiceModel.MessageBodyMemberAttribute(Namespace = "http://incit.vallera.eu/", Order = 13)]
        public string DamageReportId;

        [System.ServiceModel.MessageBodyMemberAttribute(Namespace = "http://incit.vallera.eu/", Order = 14)]
        public System.Nullable<IxneTor.Vallera.DangerStatus1> DangerStatus;

        [System.ServiceModel.MessageBodyMemberAttribute(Namespace = "http://incit.vallera.eu/", Order = 15)]
        public System.Nullable<IxneTor.Vallera.AssignmentEngineAssignmentDeductionKind> Deduction;

        [System.ServiceModel.MessageBodyMemberAttribute(Namespace = "http://incit.vallera.eu/", Order = 16)]
        public string Description;

        [System.ServiceModel.MessageBodyMemberAttribute(Namespace = "http://incit.vallera.eu/", Order = 17)]
        public System.Nullable<System.DateTime> DueTime;

        [System.ServiceModel.MessageBodyMemberAttribute(Namespace = "http://incit.vallera.eu/", Order = 18)]
        public System.Nullable<System.DateTime> EndTime;

        [System.ServiceModel.MessageBodyMemberAttribute(Namespace = "http://incit.vallera.eu/", Order = 19)]
        public System.Nullable<IxneTor.Vallera.EnergyOptimizationStatusKind> EnergyOptimizationStatus;

        [System.ServiceModel.MessageBodyMemberAttribute(Namespace = "http://incit.vallera.eu/", Order = 20)]
        public string ExecutionNotice;

        [System.ServiceModel.MessageBodyMemberAttribute(Namespace = "http://incit.vallera.eu/", Order = 21)]
        public string ExternalNotifierElectronicAddress;

        [System.ServiceModel.MessageBodyMemberAttribute(Namespace = "http://incit.vallera.eu/", Order = 22)]
        public string ExtraDynamicField;

        [System.ServiceModel.MessageBodyMemberAttribute(Namespace = "http://incit.vallera.eu/", Order = 23)]
        public System.Nullable<IxneTor.Vallera.AssignmentEngineInvoiceReceiver> InvoiceReceiver;

        [System.ServiceModel.MessageBodyMemberAttribute(Namespace = "http://incit.vallera.eu/", Order = 24)]
        public System.Nullable<bool> IsDamageReport;

        [System.ServiceModel.MessageBodyMemberAttribute(Namespace = "http://incit.vallera.eu/", Order = 25)]
        public System.Nullable<bool> IsEnergyOptimization;

        [System.ServiceModel.MessageBodyMemberAttribute(Namespace = "http://incit.vallera.eu/", Order = 26)]
        public string LocationNotice;

        [System.ServiceModel.MessageBodyMemberAttribute(Namespace = "http://incit.vallera.eu/", Order = 27)]
        public int MessageCulture;

        [System.ServiceModel.MessageBodyMemberAttribute(Namespace = "http://incit.vallera.eu/", Order = 28)]
        public string Notifier;

        [System.ServiceModel.MessageBodyMemberAttribute(Namespace = "http://incit.vallera.eu/", Order = 29)]
        public string NotifierNotice;

        [System.ServiceModel.MessageBodyMemberAttribute(Namespace = "http://incit.vallera.eu/", Order = 30)]
        public string NotifierReference;

        [System.ServiceModel.MessageBodyMemberAttribute(Namespace = "http://incit.vallera.eu/", Order = 31)]
        public string Payee;

        [System.ServiceModel.MessageBodyMemberAttribute(Namespace = "http://incit.vallera.eu/", Order = 32)]
        public System.Nullable<IxneTor.Vallera.AssignmentEnginePerformStatus> PerformStatus;

        [System.ServiceModel.MessageBodyMemberAttribute(Namespace = "http://incit.vallera.eu/", Order = 33)]
        public string Performer;

        [System.ServiceModel.MessageBodyMemberAttribute(Namespace = "http://incit.vallera.eu/", Order = 34)]
        public System.Nullable<System.DateTime> PlannedExecutionDate;

        [System.ServiceModel.MessageBodyMemberAttribute(Namespace = "http://incit.vallera.eu/", Order = 35)]
        public string PlannedExecutionNote;

        [System.ServiceModel.MessageBodyMemberAttribute(Namespace = "http://incit.vallera.eu/", Order = 36)]
        public string PriorityCode;

        [System.ServiceModel.MessageBodyMemberAttribute(Namespace = "http://incit.vallera.eu/", Order = 37)]
        public string Project;

        [System.ServiceModel.MessageBodyMemberAttribute(Namespace = "http://incit.vallera.eu/", Order = 38)]
        public string ResourceCode;

        [System.ServiceModel.MessageBodyMemberAttribute(Namespace = "http://incit.vallera.eu/", Order = 39)]
        public string ResourceGroupCode;

        [System.ServiceModel.MessageBodyMemberAttribute(Namespace = "http://incit.vallera.eu/", Order = 40)]
        public IxneTor.Vallera.AssignmentRow[] Rows;

        [System.ServiceModel.MessageBodyMemberAttribute(Namespace = "http://incit.vallera.eu/", Order = 41)]
        public string SoldAgreementNumber;

        [System.ServiceModel.MessageBodyMemberAttribute(Namespace = "http://incit.vallera.eu/", Order = 42)]
        public string TypeCaption;

        [System.ServiceModel.MessageBodyMemberAttribute(Namespace = "http://incit.vallera.eu/", Order = 43)]
        public string WaitForCaption;

        public UpdateAssignmentRequest07491()
        {
        }

        public UpdateAssignmentRequest07491(string AccessObject, string Administrator, string AssignmentCode, IxneTor.Vallera.AssignmentFollower[] AssignmentFollowers, System.Nullable<System.DateTime> AssignmentStartTime, System.Nullable<IxneTor.Vallera.AssignmentStatus> AssignmentStatus, System.Nullable<IxneTor.Vallera.AssignmentEngineAssignmentType> AssignmentType, string Caption, string CategoryCaption, System.Nullable<IxneTor.Vallera.AssignmentEngineMobileStatus> CommunicationStatus, string CompanyCode, System.Nullable<byte> ComplaintCount, string[] ConnectedAssignmentCodes, string DamageReportId, System.Nullable<IxneTor.Vallera.DangerStatus1> DangerStatus, System.Nullable<IxneTor.Vallera.AssignmentEngineAssignmentDeductionKind> Deduction, string Description, System.Nullable<System.DateTime> DueTime, System.Nullable<System.DateTime> EndTime, System.Nullable<IxneTor.Vallera.EnergyOptimizationStatusKind> EnergyOptimizationStatus, string ExecutionNotice, string ExternalNotifierElectronicAddress, string ExtraDynamicField, System.Nullable<IxneTor.Vallera.AssignmentEngineInvoiceReceiver> InvoiceReceiver, System.Nullable<bool> IsDamageReport, System.Nullable<bool> IsEnergyOptimization, string LocationNotice, int MessageCulture, string Notifier, string NotifierNotice, string NotifierReference, string Payee, System.Nullable<IxneTor.Vallera.AssignmentEnginePerformStatus> PerformStatus, string Performer, System.Nullable<System.DateTime> PlannedExecutionDate, string PlannedExecutionNote, string PriorityCode, string Project, string ResourceCode, string ResourceGroupCode, IxneTor.Vallera.AssignmentRow[] Rows, string SoldAgreementNumber, string TypeCaption, string WaitForCaption)
        {
            this.AccessObject = AccessObject;
            this.Administrator = Administrator;
            this.AssignmentCode = AssignmentCode;
            this.AssignmentFollowers = AssignmentFollowers;
            this.AssignmentStartTime = AssignmentStartTime;
            this.AssignmentStatus = AssignmentStatus;
            this.AssignmentType = AssignmentType;
            this.Caption = Caption;
            this.CategoryCaption = CategoryCaption;
            this.CommunicationStatus = CommunicationStatus;
            this.CompanyCode = CompanyCode;
            this.ComplaintCount = ComplaintCount;
            this.ConnectedAssignmentCodes = ConnectedAssignmentCodes;
            this.DamageReportId = DamageReportId;
            this.DangerStatus = DangerStatus;
            this.Deduction = Deduction;
            this.Description = Description;
            this.DueTime = DueTime;
            this.EndTime = EndTime;
            this.EnergyOptimizationStatus = EnergyOptimizationStatus;
            this.ExecutionNotice = ExecutionNotice;
            this.ExternalNotifierElectronicAddress = ExternalNotifierElectronicAddress;
            this.ExtraDynamicField = ExtraDynamicField;
            this.InvoiceReceiver = InvoiceReceiver;
            this.IsDamageReport = IsDamageReport;
            this.IsEnergyOptimization = IsEnergyOptimization;
            this.LocationNotice = LocationNotice;
            this.MessageCulture = MessageCulture;
            this.Notifier = Notifier;
            this.NotifierNotice = NotifierNotice;
            this.NotifierReference = NotifierReference;
            this.Payee = Payee;
            this.PerformStatus = PerformStatus;
            this.Performer = Performer;
            this.PlannedExecutionDate = PlannedExecutionDate;
            this.PlannedExecutionNote = PlannedExecutionNote;
            this.PriorityCode = PriorityCode;
            this.Project = Project;
            this.ResourceCode = ResourceCode;
            this.ResourceGroupCode = ResourceGroupCode;
            this.Rows = Rows;
            this.SoldAgreementNumber = SoldAgreementNumber;
            this.TypeCaption = TypeCaption;
            this.WaitForCaption = WaitForCaption;
        }
    }

    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    public class ExternalServiceCatalogueClient : System.ServiceModel.ClientBase<ExternalServiceCatalogue>, ExternalServiceCatalogue
    {
        
        public ExternalServiceCatalogueClient()
        {
        }

        public ExternalServiceCatalogueClient(string endpointConfigurationName) : 
                base(endpointConfigurationName)
        {
        }

        public ExternalServiceCatalogueClient(string endpointConfigurationName, string remoteAddress) : 
                base(endpointConfigurationName, remoteAddress)
        {
        }

        public ExternalServiceCatalogueClient(string endpointConfigurationName, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(endpointConfigurationName, remoteAddress)
        {
        }

        public ExternalServiceCatalogueClient(System.ServiceModel.Channels.Binding binding, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(binding, remoteAddress)
        {
        }

        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        IxneTor.Vallera.ExecutionResult ExternalServiceCatalogue.UpdateAssignmentStatus(IxneTor.Vallera.UpdateAssignmentStatusRequest request)
        {
            return base.Channel.UpdateAssignmentStatus(request);
        }
        
        public string UpdateAssignmentStatus(
                    string AssignmentCode, 
                    int MessageCulture, 
                    IxneTor.Vallera.AssignmentStatus NewStatus,
                    out bool Success)
        {
            IxneTor.Vallera.UpdateAssignmentStatusRequest inValue = new IxneTor.Vallera.UpdateAssignmentStatusRequest();
            inValue.AssignmentCode = AssignmentCode;
            inValue.MessageCulture = MessageCulture;
            inValue.NewStatus = NewStatus;
            IxneTor.Vallera.ExecutionResult retVal = ((IxneTor.Vallera.ExternalServiceCatalogue)(this)).UpdateAssignmentStatus(inValue);
            Success = retVal.Success;
            return retVal.Message;
        }
        
        public System.Threading.Tasks.Task<IxneTor.Vallera.ExecutionResult> UpdateAssignmentStatusAsync(IxneTor.Vallera.UpdateAssignmentStatusRequest request)
        {
            return base.Channel.UpdateAssignmentStatusAsync(request);
        }
        
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        IxneTor.Vallera.CreateNewEntityResult ExternalServiceCatalogue.CreateAssignment(IxneTor.Vallera.CreateAssignmentRequest request)
        {
            return base.Channel.CreateAssignment(request);
        }
        
        public IxneTor.Vallera.EntityErrorInfo CreateAssignment(
                    string AccessObject, 
                    System.Nullable<System.DateTime> AssignmentDueDate, 
                    IxneTor.Vallera.AssignmentRowDataContract[] AssignmentRows, 
                    string AssignmentTypeCaption, 
                    string Caption, 
                    string CategoryCaption, 
                    string CompanyCode, 
                    string Description, 
                    int MessageCulture, 
                    string NotifierCode, 
                    string NotifierId, 
                    string NotifierReference, 
                    string ObjectId, 
                    string PriorityCode, 
                    string RentalId, 
                    System.DateTime WorkOrderStartTime,
                    out string Message,
                    out string ObjectDescription,
                    out IxneTor.Vallera.CreateEntityResultKind ResultKind,
                    out bool Success)
        {
            IxneTor.Vallera.CreateAssignmentRequest inValue = new IxneTor.Vallera.CreateAssignmentRequest();
            inValue.AccessObject = AccessObject;
            inValue.AssignmentDueDate = AssignmentDueDate;
            inValue.AssignmentRows = AssignmentRows;
            inValue.AssignmentTypeCaption = AssignmentTypeCaption;
            inValue.Caption = Caption;
            inValue.CategoryCaption = CategoryCaption;
            inValue.CompanyCode = CompanyCode;
            inValue.Description = Description;
            inValue.MessageCulture = MessageCulture;
            inValue.NotifierCode = NotifierCode;
            inValue.NotifierId = NotifierId;
            inValue.NotifierReference = NotifierReference;
            inValue.ObjectId = ObjectId;
            inValue.PriorityCode = PriorityCode;
            inValue.RentalId = RentalId;
            inValue.WorkOrderStartTime = WorkOrderStartTime;
            IxneTor.Vallera.CreateNewEntityResult retVal = ((IxneTor.Vallera.ExternalServiceCatalogue)(this)).CreateAssignment(inValue);
            Message = retVal.Message;
            ObjectDescription = retVal.ObjectDescription;
            ResultKind = retVal.ResultKind;
            Success = retVal.Success;
            return retVal.ErrorInformation;
        }
        
        public System.Threading.Tasks.Task<IxneTor.Vallera.CreateNewEntityResult> CreateAssignmentAsync(IxneTor.Vallera.CreateAssignmentRequest request)
        {
            return base.Channel.CreateAssignmentAsync(request);
        }
        
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        IxneTor.Vallera.ExecutionResult ExternalServiceCatalogue.CreateAssingmentDocumentConnection(IxneTor.Vallera.CreateAssignmentDocumentConnectionRequest request)
        {
            return base.Channel.CreateAssingmentDocumentConnection(request);
        }
        
        public string CreateAssingmentDocumentConnection(
                    string AssignmentCode, 
                    string CompanyCode, 
                    string DocumentCode, 
                    string DocumentRevision, 
                    int MessageCulture,
                    out bool Success)
        {
            IxneTor.Vallera.CreateAssignmentDocumentConnectionRequest inValue = new IxneTor.Vallera.CreateAssignmentDocumentConnectionRequest();
            inValue.AssignmentCode = AssignmentCode;
            inValue.CompanyCode = CompanyCode;
            inValue.DocumentCode = DocumentCode;
            inValue.DocumentRevision = DocumentRevision;
            inValue.MessageCulture = MessageCulture;
            IxneTor.Vallera.ExecutionResult retVal = ((IxneTor.Vallera.ExternalServiceCatalogue)(this)).CreateAssingmentDocumentConnection(inValue);
            Success = retVal.Success;
            return retVal.Message;
        }
        
        public System.Threading.Tasks.Task<IxneTor.Vallera.ExecutionResult> CreateAssingmentDocumentConnectionAsync(IxneTor.Vallera.CreateAssignmentDocumentConnectionRequest request)
        {
            return base.Channel.CreateAssingmentDocumentConnectionAsync(request);
        }
        
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        IxneTor.Vallera.CreateNewEntityResult ExternalServiceCatalogue.CreateDocument(IxneTor.Vallera.CreateDocumentRequest request)
        {
            return base.Channel.CreateDocument(request);
        }
        
        public IxneTor.Vallera.EntityErrorInfo CreateDocument(
                    string Caption, 
                    string Code, 
                    string CompanyCode, 
                    string DocumentTypeCaption, 
                    byte[] File, 
                    int MessageCulture, 
                    string Path, 
                    string Revision,
                    out string Message,
                    out string ObjectDescription,
                    out IxneTor.Vallera.CreateEntityResultKind ResultKind,
                    out bool Success)
        {
            IxneTor.Vallera.CreateDocumentRequest inValue = new IxneTor.Vallera.CreateDocumentRequest();
            inValue.Caption = Caption;
            inValue.Code = Code;
            inValue.CompanyCode = CompanyCode;
            inValue.DocumentTypeCaption = DocumentTypeCaption;
            inValue.File = File;
            inValue.MessageCulture = MessageCulture;
            inValue.Path = Path;
            inValue.Revision = Revision;
            IxneTor.Vallera.CreateNewEntityResult retVal = ((IxneTor.Vallera.ExternalServiceCatalogue)(this)).CreateDocument(inValue);
            Message = retVal.Message;
            ObjectDescription = retVal.ObjectDescription;
            ResultKind = retVal.ResultKind;
            Success = retVal.Success;
            return retVal.ErrorInformation;
        }
        
        public System.Threading.Tasks.Task<IxneTor.Vallera.CreateNewEntityResult> CreateDocumentAsync(IxneTor.Vallera.CreateDocumentRequest request)
        {
            return base.Channel.CreateDocumentAsync(request);
        }
        
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        IxneTor.Vallera.GetAssignmentResult ExternalServiceCatalogue.GetAssignment(IxneTor.Vallera.GetDataByCodeRequest request)
        {
            return base.Channel.GetAssignment(request);
        }
        
        public IxneTor.Vallera.Assignment GetAssignment(
                    string Code, 
                    string CompanyCode, 
                    int MessageCulture,
                    out string Message,
                    out bool Success)
        {
            IxneTor.Vallera.GetDataByCodeRequest inValue = new IxneTor.Vallera.GetDataByCodeRequest();
            inValue.Code = Code;
            inValue.CompanyCode = CompanyCode;
            inValue.MessageCulture = MessageCulture;
            IxneTor.Vallera.GetAssignmentResult retVal = ((IxneTor.Vallera.ExternalServiceCatalogue)(this)).GetAssignment(inValue);
            Message = retVal.Message;
            Success = retVal.Success;
            return retVal.Assignment;
        }
        
        public System.Threading.Tasks.Task<IxneTor.Vallera.GetAssignmentResult> GetAssignmentAsync(IxneTor.Vallera.GetDataByCodeRequest request)
        {
            return base.Channel.GetAssignmentAsync(request);
        }
        
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        IxneTor.Vallera.GetAssignmentListResult07491 ExternalServiceCatalogue.GetAssignmentList07491(IxneTor.Vallera.GetAssignmentListRequest07491 request)
        {
            return base.Channel.GetAssignmentList07491(request);
        }
        
        public IxneTor.Vallera.AssignmentListAssignment07491[] GetAssignmentList07491(
                    string AccessObjectCaption, 
                    string AssignmentCompanyCode, 
                    System.Nullable<System.DateTime> ChangedFrom, 
                    System.Nullable<System.DateTime> ChangedTo, 
                    string CompanyCode, 
                    string ContactCodeNotifier, 
                    string ContactCodePayer, 
                    System.Nullable<System.DateTime> CreatedFrom, 
                    System.Nullable<System.DateTime> CreatedTo, 
                    int MessageCulture, 
                    System.Nullable<IxneTor.Vallera.ObjectType> RealEstateObjectTypes, 
                    IxneTor.Vallera.FilterDataContractOfObjectType[] RealEstateObjectTypesFilters, 
                    string RentalObjectId, 
                    System.Nullable<IxneTor.Vallera.AssignmentFilterStatus> Status, 
                    IxneTor.Vallera.FilterDataContractOfAssignmentStatus[] StatusFilters,
                    out string Message,
                    out bool Success)
        {
            IxneTor.Vallera.GetAssignmentListRequest07491 inValue = new IxneTor.Vallera.GetAssignmentListRequest07491();
            inValue.AccessObjectCaption = AccessObjectCaption;
            inValue.AssignmentCompanyCode = AssignmentCompanyCode;
            inValue.ChangedFrom = ChangedFrom;
            inValue.ChangedTo = ChangedTo;
            inValue.CompanyCode = CompanyCode;
            inValue.ContactCodeNotifier = ContactCodeNotifier;
            inValue.ContactCodePayer = ContactCodePayer;
            inValue.CreatedFrom = CreatedFrom;
            inValue.CreatedTo = CreatedTo;
            inValue.MessageCulture = MessageCulture;
            inValue.RealEstateObjectTypes = RealEstateObjectTypes;
            inValue.RealEstateObjectTypesFilters = RealEstateObjectTypesFilters;
            inValue.RentalObjectId = RentalObjectId;
            inValue.Status = Status;
            inValue.StatusFilters = StatusFilters;
            IxneTor.Vallera.GetAssignmentListResult07491 retVal = ((IxneTor.Vallera.ExternalServiceCatalogue)(this)).GetAssignmentList07491(inValue);
            Message = retVal.Message;
            Success = retVal.Success;
            return retVal.Assignments;
        }
        
        public System.Threading.Tasks.Task<IxneTor.Vallera.GetAssignmentListResult07491> GetAssignmentList07491Async(IxneTor.Vallera.GetAssignmentListRequest07491 request)
        {
            return base.Channel.GetAssignmentList07491Async(request);
        }
        
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        IxneTor.Vallera.GetDocumentResult ExternalServiceCatalogue.GetDocument(IxneTor.Vallera.GetDocumentRequest request)
        {
            return base.Channel.GetDocument(request);
        }
        
        public IxneTor.Vallera.Document GetDocument(
                    string Caption, 
                    string Code, 
                    string CompanyCode, 
                    int MessageCulture, 
                    string Revision,
                    out string Message,
                    out bool Success)
        {
            IxneTor.Vallera.GetDocumentRequest inValue = new IxneTor.Vallera.GetDocumentRequest();
            inValue.Caption = Caption;
            inValue.Code = Code;
            inValue.CompanyCode = CompanyCode;
            inValue.MessageCulture = MessageCulture;
            inValue.Revision = Revision;
            IxneTor.Vallera.GetDocumentResult retVal = ((IxneTor.Vallera.ExternalServiceCatalogue)(this)).GetDocument(inValue);
            Message = retVal.Message;
            Success = retVal.Success;
            return retVal.Document;
        }
        
        public System.Threading.Tasks.Task<IxneTor.Vallera.GetDocumentResult> GetDocumentAsync(IxneTor.Vallera.GetDocumentRequest request)
        {
            return base.Channel.GetDocumentAsync(request);
        }
        
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        IxneTor.Vallera.DocumentFileResult ExternalServiceCatalogue.GetDocumentsConnectedToObject(IxneTor.Vallera.DocumentFileRequest request)
        {
            return base.Channel.GetDocumentsConnectedToObject(request);
        }
        
        public string GetDocumentsConnectedToObject(
                    string CompanyCode, 
                    string ConnectionId, 
                    IxneTor.Vallera.DocumentConnectionType ConnectionType, 
                    System.Uri FileDataDestinationFolder, 
                    string Id, 
                    int MessageCulture, 
                    bool WouldPopulateFileData, 
                    bool WouldPopulateParentDocuments,
                    out System.Uri[] DocumentFileCopies,
                    out string Message,
                    out IxneTor.Vallera.Document[] SourceDocuments,
                    out bool Success)
        {
            IxneTor.Vallera.DocumentFileRequest inValue = new IxneTor.Vallera.DocumentFileRequest();
            inValue.CompanyCode = CompanyCode;
            inValue.ConnectionId = ConnectionId;
            inValue.ConnectionType = ConnectionType;
            inValue.FileDataDestinationFolder = FileDataDestinationFolder;
            inValue.Id = Id;
            inValue.MessageCulture = MessageCulture;
            inValue.WouldPopulateFileData = WouldPopulateFileData;
            inValue.WouldPopulateParentDocuments = WouldPopulateParentDocuments;
            IxneTor.Vallera.DocumentFileResult retVal = ((IxneTor.Vallera.ExternalServiceCatalogue)(this)).GetDocumentsConnectedToObject(inValue);
            DocumentFileCopies = retVal.DocumentFileCopies;
            Message = retVal.Message;
            SourceDocuments = retVal.SourceDocuments;
            Success = retVal.Success;
            return retVal.Code;
        }
        
        public System.Threading.Tasks.Task<IxneTor.Vallera.DocumentFileResult> GetDocumentsConnectedToObjectAsync(IxneTor.Vallera.DocumentFileRequest request)
        {
            return base.Channel.GetDocumentsConnectedToObjectAsync(request);
        }
        
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        IxneTor.Vallera.ExecutionResult ExternalServiceCatalogue.UpdateAssignment07401(IxneTor.Vallera.UpdateAssignmentRequest07491 request)
        {
            return base.Channel.UpdateAssignment07401(request);
        }
        
        public string UpdateAssignment07401(
                    string AccessObject, 
                    string Administrator, 
                    string AssignmentCode, 
                    IxneTor.Vallera.AssignmentFollower[] AssignmentFollowers, 
                    System.Nullable<System.DateTime> AssignmentStartTime, 
                    System.Nullable<IxneTor.Vallera.AssignmentStatus> AssignmentStatus, 
                    System.Nullable<IxneTor.Vallera.AssignmentEngineAssignmentType> AssignmentType, 
                    string Caption, 
                    string CategoryCaption, 
                    System.Nullable<IxneTor.Vallera.AssignmentEngineMobileStatus> CommunicationStatus, 
                    string CompanyCode, 
                    System.Nullable<byte> ComplaintCount, 
                    string[] ConnectedAssignmentCodes, 
                    string DamageReportId, 
                    System.Nullable<IxneTor.Vallera.DangerStatus1> DangerStatus, 
                    System.Nullable<IxneTor.Vallera.AssignmentEngineAssignmentDeductionKind> Deduction, 
                    string Description, 
                    System.Nullable<System.DateTime> DueTime, 
                    System.Nullable<System.DateTime> EndTime, 
                    System.Nullable<IxneTor.Vallera.EnergyOptimizationStatusKind> EnergyOptimizationStatus, 
                    string ExecutionNotice, 
                    string ExternalNotifierElectronicAddress, 
                    string ExtraDynamicField, 
                    System.Nullable<IxneTor.Vallera.AssignmentEngineInvoiceReceiver> InvoiceReceiver, 
                    System.Nullable<bool> IsDamageReport, 
                    System.Nullable<bool> IsEnergyOptimization, 
                    string LocationNotice, 
                    int MessageCulture, 
                    string Notifier, 
                    string NotifierNotice, 
                    string NotifierReference, 
                    string Payee, 
                    System.Nullable<IxneTor.Vallera.AssignmentEnginePerformStatus> PerformStatus, 
                    string Performer, 
                    System.Nullable<System.DateTime> PlannedExecutionDate, 
                    string PlannedExecutionNote, 
                    string PriorityCode, 
                    string Project, 
                    string ResourceCode, 
                    string ResourceGroupCode, 
                    IxneTor.Vallera.AssignmentRow[] Rows, 
                    string SoldAgreementNumber, 
                    string TypeCaption, 
                    string WaitForCaption,
                    out bool Success)
        {
            IxneTor.Vallera.UpdateAssignmentRequest07491 inValue = new IxneTor.Vallera.UpdateAssignmentRequest07491();
            inValue.AccessObject = AccessObject;
            inValue.Administrator = Administrator;
            inValue.AssignmentCode = AssignmentCode;
            inValue.AssignmentFollowers = AssignmentFollowers;
            inValue.AssignmentStartTime = AssignmentStartTime;
            inValue.AssignmentStatus = AssignmentStatus;
            inValue.AssignmentType = AssignmentType;
            inValue.Caption = Caption;
            inValue.CategoryCaption = CategoryCaption;
            inValue.CommunicationStatus = CommunicationStatus;
            inValue.CompanyCode = CompanyCode;
            inValue.ComplaintCount = ComplaintCount;
            inValue.ConnectedAssignmentCodes = ConnectedAssignmentCodes;
            inValue.DamageReportId = DamageReportId;
            inValue.DangerStatus = DangerStatus;
            inValue.Deduction = Deduction;
            inValue.Description = Description;
            inValue.DueTime = DueTime;
            inValue.EndTime = EndTime;
            inValue.EnergyOptimizationStatus = EnergyOptimizationStatus;
            inValue.ExecutionNotice = ExecutionNotice;
            inValue.ExternalNotifierElectronicAddress = ExternalNotifierElectronicAddress;
            inValue.ExtraDynamicField = ExtraDynamicField;
            inValue.InvoiceReceiver = InvoiceReceiver;
            inValue.IsDamageReport = IsDamageReport;
            inValue.IsEnergyOptimization = IsEnergyOptimization;
            inValue.LocationNotice = LocationNotice;
            inValue.MessageCulture = MessageCulture;
            inValue.Notifier = Notifier;
            inValue.NotifierNotice = NotifierNotice;
            inValue.NotifierReference = NotifierReference;
            inValue.Payee = Payee;
            inValue.PerformStatus = PerformStatus;
            inValue.Performer = Performer;
            inValue.PlannedExecutionDate = PlannedExecutionDate;
            inValue.PlannedExecutionNote = PlannedExecutionNote;
            inValue.PriorityCode = PriorityCode;
            inValue.Project = Project;
            inValue.ResourceCode = ResourceCode;
            inValue.ResourceGroupCode = ResourceGroupCode;
            inValue.Rows = Rows;
            inValue.SoldAgreementNumber = SoldAgreementNumber;
            inValue.TypeCaption = TypeCaption;
            inValue.WaitForCaption = WaitForCaption;
            IxneTor.Vallera.ExecutionResult retVal = ((IxneTor.Vallera.ExternalServiceCatalogue)(this)).UpdateAssignment07401(inValue);
            Success = retVal.Success;
            return retVal.Message;
        }
        
        public System.Threading.Tasks.Task<IxneTor.Vallera.ExecutionResult> UpdateAssignment07401Async(IxneTor.Vallera.UpdateAssignmentRequest07491 request)
        {
            return base.Channel.UpdateAssignment07401Async(request);
        }
    }
}
#pragma warning restore 1591

namespace IxneTor.Vallera
{
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.Runtime.Serialization.DataContractAttribute(Namespace="http://incit.vallera.eu/data/", Name="AssignmentDebitingType")]
    public enum AssignmentDebitingType : byte
    {
        [System.Runtime.Serialization.EnumMemberAttribute()]
        Invoiced = 2,

        [System.Runtime.Serialization.EnumMemberAttribute()]
        IncludedInAgreement = 1,

        [System.Runtime.Serialization.EnumMemberAttribute()]
        NotSelcted = 0,
    }

    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.Runtime.Serialization.DataContractAttribute(Namespace="http://incit.vallera.eu/data/", Name="AssignmentDeductionKind")]
    public enum AssignmentDeductionKind : byte
    {
        [System.Runtime.Serialization.EnumMemberAttribute()]
        None = 0,

        [System.Runtime.Serialization.EnumMemberAttribute()]
        ROT = 1,

        [System.Runtime.Serialization.EnumMemberAttribute()]
        RUT = 2,
    }

    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.Runtime.Serialization.DataContractAttribute(Namespace="http://schemas.datacontract.org/2004/07/Incit.Vallera.Business.Ao", Name="AssignmentEngine.AssignmentDeductionKind")]
    public enum AssignmentEngineAssignmentDeductionKind : byte
    {
        [System.Runtime.Serialization.EnumMemberAttribute()]
        None = 0,

        [System.Runtime.Serialization.EnumMemberAttribute()]
        ROT = 1,

        [System.Runtime.Serialization.EnumMemberAttribute()]
        RUT = 2,
    }

    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.Runtime.Serialization.DataContractAttribute(Namespace="http://schemas.datacontract.org/2004/07/Incit.Vallera.Business.Ao", Name="AssignmentEngine.AssignmentType")]
    public enum AssignmentEngineAssignmentType : byte
    {
        [System.Runtime.Serialization.EnumMemberAttribute()]
        ErrorReport = 1,

        [System.Runtime.Serialization.EnumMemberAttribute()]
        Assignment = 2,
    }

    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.Runtime.Serialization.DataContractAttribute(Namespace="http://schemas.datacontract.org/2004/07/Incit.Vallera.Business.Ao", Name="AssignmentEngine.InvoiceReceiver")]
    public enum AssignmentEngineInvoiceReceiver : byte
    {
        [System.Runtime.Serialization.EnumMemberAttribute()]
        None = 0,

        [System.Runtime.Serialization.EnumMemberAttribute()]
        Wait = 1,

        [System.Runtime.Serialization.EnumMemberAttribute()]
        Notifier = 2,

        [System.Runtime.Serialization.EnumMemberAttribute()]
        ProjectCustomer = 3,

        [System.Runtime.Serialization.EnumMemberAttribute()]
        Other = 4,

        [System.Runtime.Serialization.EnumMemberAttribute()]
        MotherNotifier = 5,

        [System.Runtime.Serialization.EnumMemberAttribute()]
        Capitalization = 6,
    }

    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.Runtime.Serialization.DataContractAttribute(Namespace="http://schemas.datacontract.org/2004/07/Incit.Vallera.Business.Ao", Name="AssignmentEngine.MobileStatus")]
    public enum AssignmentEngineMobileStatus : byte
    {
        [System.Runtime.Serialization.EnumMemberAttribute()]
        None = 0,

        [System.Runtime.Serialization.EnumMemberAttribute()]
        Wait = 1,

        [System.Runtime.Serialization.EnumMemberAttribute()]
        Rejected = 2,

        [System.Runtime.Serialization.EnumMemberAttribute()]
        Accepted = 3,
    }
}
namespace IxneTor
{
	public enum ResourceType
	{
		WorkorderImport= 217,
		WorkorderExport= 218,
	}
}
