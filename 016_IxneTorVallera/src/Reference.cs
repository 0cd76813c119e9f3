namespace IxneTor.Vallera {
    using System.Runtime.Serialization;
    using System;
    
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.Runtime.Serialization.DataContractAttribute(Name="AssignmentFollower", Namespace="http://incit.vallera.eu/data/")]
    [System.SerializableAttribute()]
    public class AssignmentFollower : object, System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged {
        
        [System.NonSerializedAttribute()]
        private System.Runtime.Serialization.ExtensionDataObject extensionDataField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string ContactCodeField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private byte NotificationKindField;
        
        [global::System.ComponentModel.BrowsableAttribute(false)]
        public System.Runtime.Serialization.ExtensionDataObject ExtensionData {
            get {
                return this.extensionDataField;
            }
            set {
                this.extensionDataField = value;
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string ContactCode {
            get {
                return this.ContactCodeField;
            }
            set {
                if ((object.ReferenceEquals(this.ContactCodeField, value) != true)) {
                    this.ContactCodeField = value;
                    this.RaisePropertyChanged("ContactCode");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public byte NotificationKind {
            get {
                return this.NotificationKindField;
            }
            set {
                if ((this.NotificationKindField.Equals(value) != true)) {
                    this.NotificationKindField = value;
                    this.RaisePropertyChanged("NotificationKind");
                }
            }
        }
        
        public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;
        
        protected void RaisePropertyChanged(string propertyName) {
            System.ComponentModel.PropertyChangedEventHandler propertyChanged = this.PropertyChanged;
            if ((propertyChanged != null)) {
                propertyChanged(this, new System.ComponentModel.PropertyChangedEventArgs(propertyName));
            }
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.Runtime.Serialization.DataContractAttribute(Name="AssignmentRow", Namespace="http://incit.vallera.eu/data/")]
    [System.SerializableAttribute()]
    public class AssignmentRow : object, System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged {
        
        [System.NonSerializedAttribute()]
        private System.Runtime.Serialization.ExtensionDataObject extensionDataField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string CaptionField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string DetailCodeField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string ErrorTypeCodeField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string LocationCodeField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string MeasureCodeField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string PartOfBuildingCodeField;
        
        [global::System.ComponentModel.BrowsableAttribute(false)]
        public System.Runtime.Serialization.ExtensionDataObject ExtensionData {
            get {
                return this.extensionDataField;
            }
            set {
                this.extensionDataField = value;
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string Caption {
            get {
                return this.CaptionField;
            }
            set {
                if ((object.ReferenceEquals(this.CaptionField, value) != true)) {
                    this.CaptionField = value;
                    this.RaisePropertyChanged("Caption");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string DetailCode {
            get {
                return this.DetailCodeField;
            }
            set {
                if ((object.ReferenceEquals(this.DetailCodeField, value) != true)) {
                    this.DetailCodeField = value;
                    this.RaisePropertyChanged("DetailCode");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string ErrorTypeCode {
            get {
                return this.ErrorTypeCodeField;
            }
            set {
                if ((object.ReferenceEquals(this.ErrorTypeCodeField, value) != true)) {
                    this.ErrorTypeCodeField = value;
                    this.RaisePropertyChanged("ErrorTypeCode");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string LocationCode {
            get {
                return this.LocationCodeField;
            }
            set {
                if ((object.ReferenceEquals(this.LocationCodeField, value) != true)) {
                    this.LocationCodeField = value;
                    this.RaisePropertyChanged("LocationCode");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string MeasureCode {
            get {
                return this.MeasureCodeField;
            }
            set {
                if ((object.ReferenceEquals(this.MeasureCodeField, value) != true)) {
                    this.MeasureCodeField = value;
                    this.RaisePropertyChanged("MeasureCode");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string PartOfBuildingCode {
            get {
                return this.PartOfBuildingCodeField;
            }
            set {
                if ((object.ReferenceEquals(this.PartOfBuildingCodeField, value) != true)) {
                    this.PartOfBuildingCodeField = value;
                    this.RaisePropertyChanged("PartOfBuildingCode");
                }
            }
        }
        
        public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;
        
        protected void RaisePropertyChanged(string propertyName) {
            System.ComponentModel.PropertyChangedEventHandler propertyChanged = this.PropertyChanged;
            if ((propertyChanged != null)) {
                propertyChanged(this, new System.ComponentModel.PropertyChangedEventArgs(propertyName));
            }
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ServiceModel.MessageContractAttribute(WrapperName="UpdateAssignmentStatusRequest", WrapperNamespace="http://incit.vallera.eu/service/", IsWrapped=true)]
    public class UpdateAssignmentStatusRequest {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://incit.vallera.eu/", Order=0)]
        public string AssignmentCode;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://incit.vallera.eu/", Order=1)]
        public int MessageCulture;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://incit.vallera.eu/", Order=2)]
        public IxneTor.Vallera.AssignmentStatus NewStatus;
        
        public UpdateAssignmentStatusRequest() {
        }
        
        public UpdateAssignmentStatusRequest(string AssignmentCode, int MessageCulture, IxneTor.Vallera.AssignmentStatus NewStatus) {
            this.AssignmentCode = AssignmentCode;
            this.MessageCulture = MessageCulture;
            this.NewStatus = NewStatus;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ServiceModel.MessageContractAttribute(WrapperName="ExecutionResult", WrapperNamespace="http://incit.vallera.eu/service/", IsWrapped=true)]
    public class ExecutionResult {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://incit.vallera.eu/", Order=0)]
        public string Message;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://incit.vallera.eu/", Order=1)]
        public bool Success;
        
        public ExecutionResult() {
        }
        
        public ExecutionResult(string Message, bool Success) {
            this.Message = Message;
            this.Success = Success;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ServiceModel.MessageContractAttribute(WrapperName="CreateAssignmentRequest", WrapperNamespace="http://incit.vallera.eu/service/", IsWrapped=true)]
    public class CreateAssignmentRequest {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://incit.vallera.eu/", Order=0)]
        public string AccessObject;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://incit.vallera.eu/", Order=1)]
        public System.Nullable<System.DateTime> AssignmentDueDate;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://incit.vallera.eu/", Order=2)]
        public IxneTor.Vallera.AssignmentRowDataContract[] AssignmentRows;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://incit.vallera.eu/", Order=3)]
        public string AssignmentTypeCaption;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://incit.vallera.eu/", Order=4)]
        public string Caption;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://incit.vallera.eu/", Order=5)]
        public string CategoryCaption;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://incit.vallera.eu/", Order=6)]
        public string CompanyCode;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://incit.vallera.eu/", Order=7)]
        public string Description;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://incit.vallera.eu/", Order=8)]
        public int MessageCulture;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://incit.vallera.eu/", Order=9)]
        public string NotifierCode;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://incit.vallera.eu/", Order=10)]
        public string NotifierId;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://incit.vallera.eu/", Order=11)]
        public string NotifierReference;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://incit.vallera.eu/", Order=12)]
        public string ObjectId;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://incit.vallera.eu/", Order=13)]
        public string PriorityCode;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://incit.vallera.eu/", Order=14)]
        public string RentalId;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://incit.vallera.eu/", Order=15)]
        public System.DateTime WorkOrderStartTime;
        
        public CreateAssignmentRequest() {
        }
        
        public CreateAssignmentRequest(string AccessObject, System.Nullable<System.DateTime> AssignmentDueDate, IxneTor.Vallera.AssignmentRowDataContract[] AssignmentRows, string AssignmentTypeCaption, string Caption, string CategoryCaption, string CompanyCode, string Description, int MessageCulture, string NotifierCode, string NotifierId, string NotifierReference, string ObjectId, string PriorityCode, string RentalId, System.DateTime WorkOrderStartTime) {
            this.AccessObject = AccessObject;
            this.AssignmentDueDate = AssignmentDueDate;
            this.AssignmentRows = AssignmentRows;
            this.AssignmentTypeCaption = AssignmentTypeCaption;
            this.Caption = Caption;
            this.CategoryCaption = CategoryCaption;
            this.CompanyCode = CompanyCode;
            this.Description = Description;
            this.MessageCulture = MessageCulture;
            this.NotifierCode = NotifierCode;
            this.NotifierId = NotifierId;
            this.NotifierReference = NotifierReference;
            this.ObjectId = ObjectId;
            this.PriorityCode = PriorityCode;
            this.RentalId = RentalId;
            this.WorkOrderStartTime = WorkOrderStartTime;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ServiceModel.MessageContractAttribute(WrapperName="CreateNewEntityResult", WrapperNamespace="http://incit.vallera.eu/service/", IsWrapped=true)]
    public class CreateNewEntityResult {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://incit.vallera.eu/", Order=0)]
        public IxneTor.Vallera.EntityErrorInfo ErrorInformation;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://incit.vallera.eu/", Order=1)]
        public string Message;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://incit.vallera.eu/", Order=2)]
        public string ObjectDescription;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://incit.vallera.eu/", Order=3)]
        public IxneTor.Vallera.CreateEntityResultKind ResultKind;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://incit.vallera.eu/", Order=4)]
        public bool Success;
        
        public CreateNewEntityResult() {
        }
        
        public CreateNewEntityResult(IxneTor.Vallera.EntityErrorInfo ErrorInformation, string Message, string ObjectDescription, IxneTor.Vallera.CreateEntityResultKind ResultKind, bool Success) {
            this.ErrorInformation = ErrorInformation;
            this.Message = Message;
            this.ObjectDescription = ObjectDescription;
            this.ResultKind = ResultKind;
            this.Success = Success;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ServiceModel.MessageContractAttribute(WrapperName="CreateAssignmentDocumentConnectionRequest", WrapperNamespace="http://incit.vallera.eu/service/", IsWrapped=true)]
    public class CreateAssignmentDocumentConnectionRequest {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://incit.vallera.eu/", Order=0)]
        public string AssignmentCode;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://incit.vallera.eu/", Order=1)]
        public string CompanyCode;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://incit.vallera.eu/", Order=2)]
        public string DocumentCode;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://incit.vallera.eu/", Order=3)]
        public string DocumentRevision;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://incit.vallera.eu/", Order=4)]
        public int MessageCulture;
        
        public CreateAssignmentDocumentConnectionRequest() {
        }
        
        public CreateAssignmentDocumentConnectionRequest(string AssignmentCode, string CompanyCode, string DocumentCode, string DocumentRevision, int MessageCulture) {
            this.AssignmentCode = AssignmentCode;
            this.CompanyCode = CompanyCode;
            this.DocumentCode = DocumentCode;
            this.DocumentRevision = DocumentRevision;
            this.MessageCulture = MessageCulture;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ServiceModel.MessageContractAttribute(WrapperName="CreateDocumentRequest", WrapperNamespace="http://incit.vallera.eu/service/", IsWrapped=true)]
    public class CreateDocumentRequest {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://incit.vallera.eu/", Order=0)]
        public string Caption;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://incit.vallera.eu/", Order=1)]
        public string Code;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://incit.vallera.eu/", Order=2)]
        public string CompanyCode;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://incit.vallera.eu/", Order=3)]
        public string DocumentTypeCaption;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://incit.vallera.eu/", Order=4)]
        public byte[] File;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://incit.vallera.eu/", Order=5)]
        public int MessageCulture;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://incit.vallera.eu/", Order=6)]
        public string Path;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://incit.vallera.eu/", Order=7)]
        public string Revision;
        
        public CreateDocumentRequest() {
        }
        
        public CreateDocumentRequest(string Caption, string Code, string CompanyCode, string DocumentTypeCaption, byte[] File, int MessageCulture, string Path, string Revision) {
            this.Caption = Caption;
            this.Code = Code;
            this.CompanyCode = CompanyCode;
            this.DocumentTypeCaption = DocumentTypeCaption;
            this.File = File;
            this.MessageCulture = MessageCulture;
            this.Path = Path;
            this.Revision = Revision;
        }
    }

    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ServiceModel.MessageContractAttribute(WrapperName="GetDataByCodeRequest", WrapperNamespace="http://incit.vallera.eu/service/", IsWrapped=true)]
    public class GetDataByCodeRequest {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://incit.vallera.eu/", Order=0)]
        public string Code;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://incit.vallera.eu/", Order=1)]
        public string CompanyCode;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://incit.vallera.eu/", Order=2)]
        public int MessageCulture;
        
        public GetDataByCodeRequest() {
        }
        
        public GetDataByCodeRequest(string Code, string CompanyCode, int MessageCulture) {
            this.Code = Code;
            this.CompanyCode = CompanyCode;
            this.MessageCulture = MessageCulture;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ServiceModel.MessageContractAttribute(WrapperName="GetAssignmentResult", WrapperNamespace="http://incit.vallera.eu/service/", IsWrapped=true)]
    public class GetAssignmentResult {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://incit.vallera.eu/", Order=0)]
        public IxneTor.Vallera.Assignment Assignment;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://incit.vallera.eu/", Order=1)]
        public string Message;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://incit.vallera.eu/", Order=2)]
        public bool Success;
        
        public GetAssignmentResult() {
        }
        
        public GetAssignmentResult(IxneTor.Vallera.Assignment Assignment, string Message, bool Success) {
            this.Assignment = Assignment;
            this.Message = Message;
            this.Success = Success;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ServiceModel.MessageContractAttribute(WrapperName="GetAssignmentListRequest07491", WrapperNamespace="http://incit.vallera.eu/service/", IsWrapped=true)]
    public class GetAssignmentListRequest07491 {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://incit.vallera.eu/", Order=0)]
        public string AccessObjectCaption;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://incit.vallera.eu/", Order=1)]
        public string AssignmentCompanyCode;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://incit.vallera.eu/", Order=2)]
        public System.Nullable<System.DateTime> ChangedFrom;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://incit.vallera.eu/", Order=3)]
        public System.Nullable<System.DateTime> ChangedTo;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://incit.vallera.eu/", Order=4)]
        public string CompanyCode;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://incit.vallera.eu/", Order=5)]
        public string ContactCodeNotifier;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://incit.vallera.eu/", Order=6)]
        public string ContactCodePayer;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://incit.vallera.eu/", Order=7)]
        public System.Nullable<System.DateTime> CreatedFrom;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://incit.vallera.eu/", Order=8)]
        public System.Nullable<System.DateTime> CreatedTo;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://incit.vallera.eu/", Order=9)]
        public int MessageCulture;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://incit.vallera.eu/", Order=10)]
        public System.Nullable<IxneTor.Vallera.ObjectType> RealEstateObjectTypes;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://incit.vallera.eu/", Order=11)]
        public IxneTor.Vallera.FilterDataContractOfObjectType[] RealEstateObjectTypesFilters;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://incit.vallera.eu/", Order=12)]
        public string RentalObjectId;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://incit.vallera.eu/", Order=13)]
        public System.Nullable<IxneTor.Vallera.AssignmentFilterStatus> Status;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://incit.vallera.eu/", Order=14)]
        public IxneTor.Vallera.FilterDataContractOfAssignmentStatus[] StatusFilters;
        
        public GetAssignmentListRequest07491() {
        }
        
        public GetAssignmentListRequest07491(string AccessObjectCaption, string AssignmentCompanyCode, System.Nullable<System.DateTime> ChangedFrom, System.Nullable<System.DateTime> ChangedTo, string CompanyCode, string ContactCodeNotifier, string ContactCodePayer, System.Nullable<System.DateTime> CreatedFrom, System.Nullable<System.DateTime> CreatedTo, int MessageCulture, System.Nullable<IxneTor.Vallera.ObjectType> RealEstateObjectTypes, IxneTor.Vallera.FilterDataContractOfObjectType[] RealEstateObjectTypesFilters, string RentalObjectId, System.Nullable<IxneTor.Vallera.AssignmentFilterStatus> Status, IxneTor.Vallera.FilterDataContractOfAssignmentStatus[] StatusFilters) {
            this.AccessObjectCaption = AccessObjectCaption;
            this.AssignmentCompanyCode = AssignmentCompanyCode;
            this.ChangedFrom = ChangedFrom;
            this.ChangedTo = ChangedTo;
            this.CompanyCode = CompanyCode;
            this.ContactCodeNotifier = ContactCodeNotifier;
            this.ContactCodePayer = ContactCodePayer;
            this.CreatedFrom = CreatedFrom;
            this.CreatedTo = CreatedTo;
            this.MessageCulture = MessageCulture;
            this.RealEstateObjectTypes = RealEstateObjectTypes;
            this.RealEstateObjectTypesFilters = RealEstateObjectTypesFilters;
            this.RentalObjectId = RentalObjectId;
            this.Status = Status;
            this.StatusFilters = StatusFilters;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ServiceModel.MessageContractAttribute(WrapperName="GetAssignmentListResult07491", WrapperNamespace="http://incit.vallera.eu/service/", IsWrapped=true)]
    public class GetAssignmentListResult07491 {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://incit.vallera.eu/", Order=0)]
        public IxneTor.Vallera.AssignmentListAssignment07491[] Assignments;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://incit.vallera.eu/", Order=1)]
        public string Message;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://incit.vallera.eu/", Order=2)]
        public bool Success;
        
        public GetAssignmentListResult07491() {
        }
        
        public GetAssignmentListResult07491(IxneTor.Vallera.AssignmentListAssignment07491[] Assignments, string Message, bool Success) {
            this.Assignments = Assignments;
            this.Message = Message;
            this.Success = Success;
        }
    }

    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ServiceModel.MessageContractAttribute(WrapperName="GetDocumentRequest", WrapperNamespace="http://incit.vallera.eu/service/", IsWrapped=true)]
    public class GetDocumentRequest {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://incit.vallera.eu/", Order=0)]
        public string Caption;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://incit.vallera.eu/", Order=1)]
        public string Code;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://incit.vallera.eu/", Order=2)]
        public string CompanyCode;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://incit.vallera.eu/", Order=3)]
        public int MessageCulture;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://incit.vallera.eu/", Order=4)]
        public string Revision;
        
        public GetDocumentRequest() {
        }
        
        public GetDocumentRequest(string Caption, string Code, string CompanyCode, int MessageCulture, string Revision) {
            this.Caption = Caption;
            this.Code = Code;
            this.CompanyCode = CompanyCode;
            this.MessageCulture = MessageCulture;
            this.Revision = Revision;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ServiceModel.MessageContractAttribute(WrapperName="GetDocumentResult", WrapperNamespace="http://incit.vallera.eu/service/", IsWrapped=true)]
    public class GetDocumentResult {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://incit.vallera.eu/", Order=0)]
        public IxneTor.Vallera.Document Document;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://incit.vallera.eu/", Order=1)]
        public string Message;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://incit.vallera.eu/", Order=2)]
        public bool Success;
        
        public GetDocumentResult() {
        }
        
        public GetDocumentResult(IxneTor.Vallera.Document Document, string Message, bool Success) {
            this.Document = Document;
            this.Message = Message;
            this.Success = Success;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ServiceModel.MessageContractAttribute(WrapperName="DocumentFileRequest", WrapperNamespace="http://incit.vallera.eu/service/", IsWrapped=true)]
    public class DocumentFileRequest {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://incit.vallera.eu/", Order=0)]
        public string CompanyCode;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://incit.vallera.eu/", Order=1)]
        public string ConnectionId;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://incit.vallera.eu/", Order=2)]
        public IxneTor.Vallera.DocumentConnectionType ConnectionType;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://incit.vallera.eu/", Order=3)]
        public System.Uri FileDataDestinationFolder;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://incit.vallera.eu/", Order=4)]
        public string Id;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://incit.vallera.eu/", Order=5)]
        public int MessageCulture;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://incit.vallera.eu/", Order=6)]
        public bool WouldPopulateFileData;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://incit.vallera.eu/", Order=7)]
        public bool WouldPopulateParentDocuments;
        
        public DocumentFileRequest() {
        }
        
        public DocumentFileRequest(string CompanyCode, string ConnectionId, IxneTor.Vallera.DocumentConnectionType ConnectionType, System.Uri FileDataDestinationFolder, string Id, int MessageCulture, bool WouldPopulateFileData, bool WouldPopulateParentDocuments) {
            this.CompanyCode = CompanyCode;
            this.ConnectionId = ConnectionId;
            this.ConnectionType = ConnectionType;
            this.FileDataDestinationFolder = FileDataDestinationFolder;
            this.Id = Id;
            this.MessageCulture = MessageCulture;
            this.WouldPopulateFileData = WouldPopulateFileData;
            this.WouldPopulateParentDocuments = WouldPopulateParentDocuments;
        }
    }
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ServiceModel.MessageContractAttribute(WrapperName="DocumentFileResult", WrapperNamespace="http://incit.vallera.eu/service/", IsWrapped=true)]
    public class DocumentFileResult {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://incit.vallera.eu/", Order=0)]
        public string Code;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://incit.vallera.eu/", Order=1)]
        public System.Uri[] DocumentFileCopies;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://incit.vallera.eu/", Order=2)]
        public string Message;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://incit.vallera.eu/", Order=3)]
        public IxneTor.Vallera.Document[] SourceDocuments;
        
        [System.ServiceModel.MessageBodyMemberAttribute(Namespace="http://incit.vallera.eu/", Order=4)]
        public bool Success;
        
        public DocumentFileResult() {
        }
        
        public DocumentFileResult(string Code, System.Uri[] DocumentFileCopies, string Message, IxneTor.Vallera.Document[] SourceDocuments, bool Success) {
            this.Code = Code;
            this.DocumentFileCopies = DocumentFileCopies;
            this.Message = Message;
            this.SourceDocuments = SourceDocuments;
            this.Success = Success;
        }
    }
}
