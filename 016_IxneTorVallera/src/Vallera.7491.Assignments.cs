namespace IxneTor.Vallera {
    using System.Runtime.Serialization;

    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.Runtime.Serialization.DataContractAttribute(Name="AssignmentListAssignment07491", Namespace="http://evvelix.vallera.eu/data/")]
    [System.SerializableAttribute()]
    public partial class AssignmentListAssignment07491 : object, System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged {
        
        [System.NonSerializedAttribute()]
        private System.Runtime.Serialization.ExtensionDataObject extensionDataField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string AccessObjectCaptionField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private AdministrativeUnit07491 AdministrativeUnitField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string AdministratorCaptionField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string AdministratorCodeField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private AssignmentType AssignmentTypeField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string AssignmentTypeTextField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private Building07491 BuildingField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string CaptionField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string CategoryCaptionField;
        
        private string CodeField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private MobileStatus CommunicationStatusField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string CommunicationStatusTextField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string CompanyObjectCaptionField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string CompanyObjectCodeField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private byte ComplaintCountField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string DamageReportIdField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private DangerStatus DangerStatusField;
        
        private System.DateTime DateField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private AssignmentDebitingType DebitingTypeField;
        
        private AssignmentDeductionKind DeductionField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string DeductionTextField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string DescriptionField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private System.Nullable<System.DateTime> DueDateField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private System.Nullable<System.DateTime> DueTimeField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private System.Nullable<System.DateTime> EndDateField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private System.Nullable<System.DateTime> EndTimeField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private EnergyOptimizationStatusKind EnergyOptimizationStatusField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string ExecutionNoticeField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string ExternalNotifierElectronicAddressField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string ExtraDynamicFieldField;

        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string IdField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private InvoiceReceiver InvoiceReceiverField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string InvoiceReceiverTextField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private bool IsBlockedField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private bool IsDamageReportField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private bool IsEnergyOptimizationField;
        
        private bool IsWarrantyField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private System.Nullable<System.DateTime> LastChangedField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string LocationNoticeField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private Log07491 LogLatestStatusField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string ModuleCaptionField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string NotifierCaptionField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string NotifierCodeField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string NotifierCurrentElectronicAddressField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string NotifierCurrentPhoneNumberField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string NotifierNoticeField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string ObjectLocationIdField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private bool OrderCreatedField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private PartProject07491 PartProjectField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string PayeeCaptionField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string PayeeCodeField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private PerformStatus PerformStatusField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string PerformStatusTextField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string PerformerCaptionField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string PerformerCodeField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private System.Nullable<System.DateTime> PlannedExecutionDateField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string PlannedExecutionNoteField;
        
        private AssignmentSource PlatformSourceField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string PlatformSourceTextField;
        
        private PrintStatus PrintStatusField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string PrintStatusTextField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string PriorityCodeField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private Project07491 ProjectField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private decimal ProjectReportDebitingAmountField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private RealEstate07491 RealEstateField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private System.Nullable<ObjectType> RealEstateObjectLevelsField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private System.Nullable<ObjectType> RealEstateObjectTypeField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string ResourceCaptionField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string ResourceCodeField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string ResourceGroupCaptionField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string ResourceGroupCodeField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string RowDescriptionField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private AssignmentRow07491[] RowsField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string SecondAffLevelCaptionField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string SecondAffLevelCodeField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string SoldAgreementCaptionField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string SoldAgreementNumberField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private System.Nullable<System.DateTime> StartDateField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private System.Nullable<System.DateTime> StartTimeField;
        
        private AssignmentStatus StatusField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private Log07491[] StatusChangeLogsField;
        
        private string StatusTextField;
        
        private System.DateTime TimeField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string TypeCaptionField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string UserSignatureField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string WaitForCaptionField;
        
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
        public string AccessObjectCaption {
            get {
                return this.AccessObjectCaptionField;
            }
            set {
                if ((object.ReferenceEquals(this.AccessObjectCaptionField, value) != true)) {
                    this.AccessObjectCaptionField = value;
                    this.RaisePropertyChanged("AccessObjectCaption");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public AdministrativeUnit07491 AdministrativeUnit {
            get {
                return this.AdministrativeUnitField;
            }
            set {
                if ((object.ReferenceEquals(this.AdministrativeUnitField, value) != true)) {
                    this.AdministrativeUnitField = value;
                    this.RaisePropertyChanged("AdministrativeUnit");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string AdministratorCaption {
            get {
                return this.AdministratorCaptionField;
            }
            set {
                if ((object.ReferenceEquals(this.AdministratorCaptionField, value) != true)) {
                    this.AdministratorCaptionField = value;
                    this.RaisePropertyChanged("AdministratorCaption");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string AdministratorCode {
            get {
                return this.AdministratorCodeField;
            }
            set {
                if ((object.ReferenceEquals(this.AdministratorCodeField, value) != true)) {
                    this.AdministratorCodeField = value;
                    this.RaisePropertyChanged("AdministratorCode");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public AssignmentType AssignmentType {
            get {
                return this.AssignmentTypeField;
            }
            set {
                if ((this.AssignmentTypeField.Equals(value) != true)) {
                    this.AssignmentTypeField = value;
                    this.RaisePropertyChanged("AssignmentType");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string AssignmentTypeText {
            get {
                return this.AssignmentTypeTextField;
            }
            set {
                if ((object.ReferenceEquals(this.AssignmentTypeTextField, value) != true)) {
                    this.AssignmentTypeTextField = value;
                    this.RaisePropertyChanged("AssignmentTypeText");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public Building07491 Building {
            get {
                return this.BuildingField;
            }
            set {
                if ((object.ReferenceEquals(this.BuildingField, value) != true)) {
                    this.BuildingField = value;
                    this.RaisePropertyChanged("Building");
                }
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
        public string CategoryCaption {
            get {
                return this.CategoryCaptionField;
            }
            set {
                if ((object.ReferenceEquals(this.CategoryCaptionField, value) != true)) {
                    this.CategoryCaptionField = value;
                    this.RaisePropertyChanged("CategoryCaption");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(IsRequired=true)]
        public string Code {
            get {
                return this.CodeField;
            }
            set {
                if ((object.ReferenceEquals(this.CodeField, value) != true)) {
                    this.CodeField = value;
                    this.RaisePropertyChanged("Code");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public MobileStatus CommunicationStatus {
            get {
                return this.CommunicationStatusField;
            }
            set {
                if ((this.CommunicationStatusField.Equals(value) != true)) {
                    this.CommunicationStatusField = value;
                    this.RaisePropertyChanged("CommunicationStatus");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string CommunicationStatusText {
            get {
                return this.CommunicationStatusTextField;
            }
            set {
                if ((object.ReferenceEquals(this.CommunicationStatusTextField, value) != true)) {
                    this.CommunicationStatusTextField = value;
                    this.RaisePropertyChanged("CommunicationStatusText");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string CompanyObjectCaption {
            get {
                return this.CompanyObjectCaptionField;
            }
            set {
                if ((object.ReferenceEquals(this.CompanyObjectCaptionField, value) != true)) {
                    this.CompanyObjectCaptionField = value;
                    this.RaisePropertyChanged("CompanyObjectCaption");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string CompanyObjectCode {
            get {
                return this.CompanyObjectCodeField;
            }
            set {
                if ((object.ReferenceEquals(this.CompanyObjectCodeField, value) != true)) {
                    this.CompanyObjectCodeField = value;
                    this.RaisePropertyChanged("CompanyObjectCode");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public byte ComplaintCount {
            get {
                return this.ComplaintCountField;
            }
            set {
                if ((this.ComplaintCountField.Equals(value) != true)) {
                    this.ComplaintCountField = value;
                    this.RaisePropertyChanged("ComplaintCount");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string DamageReportId {
            get {
                return this.DamageReportIdField;
            }
            set {
                if ((object.ReferenceEquals(this.DamageReportIdField, value) != true)) {
                    this.DamageReportIdField = value;
                    this.RaisePropertyChanged("DamageReportId");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public DangerStatus DangerStatus {
            get {
                return this.DangerStatusField;
            }
            set {
                if ((this.DangerStatusField.Equals(value) != true)) {
                    this.DangerStatusField = value;
                    this.RaisePropertyChanged("DangerStatus");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(IsRequired=true)]
        public System.DateTime Date {
            get {
                return this.DateField;
            }
            set {
                if ((this.DateField.Equals(value) != true)) {
                    this.DateField = value;
                    this.RaisePropertyChanged("Date");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public AssignmentDebitingType DebitingType {
            get {
                return this.DebitingTypeField;
            }
            set {
                if ((this.DebitingTypeField.Equals(value) != true)) {
                    this.DebitingTypeField = value;
                    this.RaisePropertyChanged("DebitingType");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(IsRequired=true)]
        public AssignmentDeductionKind Deduction {
            get {
                return this.DeductionField;
            }
            set {
                if ((this.DeductionField.Equals(value) != true)) {
                    this.DeductionField = value;
                    this.RaisePropertyChanged("Deduction");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string DeductionText {
            get {
                return this.DeductionTextField;
            }
            set {
                if ((object.ReferenceEquals(this.DeductionTextField, value) != true)) {
                    this.DeductionTextField = value;
                    this.RaisePropertyChanged("DeductionText");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string Description {
            get {
                return this.DescriptionField;
            }
            set {
                if ((object.ReferenceEquals(this.DescriptionField, value) != true)) {
                    this.DescriptionField = value;
                    this.RaisePropertyChanged("Description");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public System.Nullable<System.DateTime> DueDate {
            get {
                return this.DueDateField;
            }
            set {
                if ((this.DueDateField.Equals(value) != true)) {
                    this.DueDateField = value;
                    this.RaisePropertyChanged("DueDate");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public System.Nullable<System.DateTime> DueTime {
            get {
                return this.DueTimeField;
            }
            set {
                if ((this.DueTimeField.Equals(value) != true)) {
                    this.DueTimeField = value;
                    this.RaisePropertyChanged("DueTime");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public System.Nullable<System.DateTime> EndDate {
            get {
                return this.EndDateField;
            }
            set {
                if ((this.EndDateField.Equals(value) != true)) {
                    this.EndDateField = value;
                    this.RaisePropertyChanged("EndDate");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public System.Nullable<System.DateTime> EndTime {
            get {
                return this.EndTimeField;
            }
            set {
                if ((this.EndTimeField.Equals(value) != true)) {
                    this.EndTimeField = value;
                    this.RaisePropertyChanged("EndTime");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public EnergyOptimizationStatusKind EnergyOptimizationStatus {
            get {
                return this.EnergyOptimizationStatusField;
            }
            set {
                if ((this.EnergyOptimizationStatusField.Equals(value) != true)) {
                    this.EnergyOptimizationStatusField = value;
                    this.RaisePropertyChanged("EnergyOptimizationStatus");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string ExecutionNotice {
            get {
                return this.ExecutionNoticeField;
            }
            set {
                if ((object.ReferenceEquals(this.ExecutionNoticeField, value) != true)) {
                    this.ExecutionNoticeField = value;
                    this.RaisePropertyChanged("ExecutionNotice");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string ExternalNotifierElectronicAddress {
            get {
                return this.ExternalNotifierElectronicAddressField;
            }
            set {
                if ((object.ReferenceEquals(this.ExternalNotifierElectronicAddressField, value) != true)) {
                    this.ExternalNotifierElectronicAddressField = value;
                    this.RaisePropertyChanged("ExternalNotifierElectronicAddress");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string ExtraDynamicField {
            get {
                return this.ExtraDynamicFieldField;
            }
            set {
                if ((object.ReferenceEquals(this.ExtraDynamicFieldField, value) != true)) {
                    this.ExtraDynamicFieldField = value;
                    this.RaisePropertyChanged("ExtraDynamicField");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string Id {
            get {
                return this.IdField;
            }
            set {
                if ((object.ReferenceEquals(this.IdField, value) != true)) {
                    this.IdField = value;
                    this.RaisePropertyChanged("Id");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public InvoiceReceiver InvoiceReceiver {
            get {
                return this.InvoiceReceiverField;
            }
            set {
                if ((this.InvoiceReceiverField.Equals(value) != true)) {
                    this.InvoiceReceiverField = value;
                    this.RaisePropertyChanged("InvoiceReceiver");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string InvoiceReceiverText {
            get {
                return this.InvoiceReceiverTextField;
            }
            set {
                if ((object.ReferenceEquals(this.InvoiceReceiverTextField, value) != true)) {
                    this.InvoiceReceiverTextField = value;
                    this.RaisePropertyChanged("InvoiceReceiverText");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public bool IsBlocked {
            get {
                return this.IsBlockedField;
            }
            set {
                if ((this.IsBlockedField.Equals(value) != true)) {
                    this.IsBlockedField = value;
                    this.RaisePropertyChanged("IsBlocked");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public bool IsDamageReport {
            get {
                return this.IsDamageReportField;
            }
            set {
                if ((this.IsDamageReportField.Equals(value) != true)) {
                    this.IsDamageReportField = value;
                    this.RaisePropertyChanged("IsDamageReport");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public bool IsEnergyOptimization {
            get {
                return this.IsEnergyOptimizationField;
            }
            set {
                if ((this.IsEnergyOptimizationField.Equals(value) != true)) {
                    this.IsEnergyOptimizationField = value;
                    this.RaisePropertyChanged("IsEnergyOptimization");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(IsRequired=true)]
        public bool IsWarranty {
            get {
                return this.IsWarrantyField;
            }
            set {
                if ((this.IsWarrantyField.Equals(value) != true)) {
                    this.IsWarrantyField = value;
                    this.RaisePropertyChanged("IsWarranty");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public System.Nullable<System.DateTime> LastChanged {
            get {
                return this.LastChangedField;
            }
            set {
                if ((this.LastChangedField.Equals(value) != true)) {
                    this.LastChangedField = value;
                    this.RaisePropertyChanged("LastChanged");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string LocationNotice {
            get {
                return this.LocationNoticeField;
            }
            set {
                if ((object.ReferenceEquals(this.LocationNoticeField, value) != true)) {
                    this.LocationNoticeField = value;
                    this.RaisePropertyChanged("LocationNotice");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public Log07491 LogLatestStatus {
            get {
                return this.LogLatestStatusField;
            }
            set {
                if ((object.ReferenceEquals(this.LogLatestStatusField, value) != true)) {
                    this.LogLatestStatusField = value;
                    this.RaisePropertyChanged("LogLatestStatus");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string ModuleCaption {
            get {
                return this.ModuleCaptionField;
            }
            set {
                if ((object.ReferenceEquals(this.ModuleCaptionField, value) != true)) {
                    this.ModuleCaptionField = value;
                    this.RaisePropertyChanged("ModuleCaption");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string NotifierCaption {
            get {
                return this.NotifierCaptionField;
            }
            set {
                if ((object.ReferenceEquals(this.NotifierCaptionField, value) != true)) {
                    this.NotifierCaptionField = value;
                    this.RaisePropertyChanged("NotifierCaption");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string NotifierCode {
            get {
                return this.NotifierCodeField;
            }
            set {
                if ((object.ReferenceEquals(this.NotifierCodeField, value) != true)) {
                    this.NotifierCodeField = value;
                    this.RaisePropertyChanged("NotifierCode");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string NotifierCurrentElectronicAddress {
            get {
                return this.NotifierCurrentElectronicAddressField;
            }
            set {
                if ((object.ReferenceEquals(this.NotifierCurrentElectronicAddressField, value) != true)) {
                    this.NotifierCurrentElectronicAddressField = value;
                    this.RaisePropertyChanged("NotifierCurrentElectronicAddress");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string NotifierCurrentPhoneNumber {
            get {
                return this.NotifierCurrentPhoneNumberField;
            }
            set {
                if ((object.ReferenceEquals(this.NotifierCurrentPhoneNumberField, value) != true)) {
                    this.NotifierCurrentPhoneNumberField = value;
                    this.RaisePropertyChanged("NotifierCurrentPhoneNumber");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string NotifierNotice {
            get {
                return this.NotifierNoticeField;
            }
            set {
                if ((object.ReferenceEquals(this.NotifierNoticeField, value) != true)) {
                    this.NotifierNoticeField = value;
                    this.RaisePropertyChanged("NotifierNotice");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string ObjectLocationId {
            get {
                return this.ObjectLocationIdField;
            }
            set {
                if ((object.ReferenceEquals(this.ObjectLocationIdField, value) != true)) {
                    this.ObjectLocationIdField = value;
                    this.RaisePropertyChanged("ObjectLocationId");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public bool OrderCreated {
            get {
                return this.OrderCreatedField;
            }
            set {
                if ((this.OrderCreatedField.Equals(value) != true)) {
                    this.OrderCreatedField = value;
                    this.RaisePropertyChanged("OrderCreated");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public PartProject07491 PartProject {
            get {
                return this.PartProjectField;
            }
            set {
                if ((object.ReferenceEquals(this.PartProjectField, value) != true)) {
                    this.PartProjectField = value;
                    this.RaisePropertyChanged("PartProject");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string PayeeCaption {
            get {
                return this.PayeeCaptionField;
            }
            set {
                if ((object.ReferenceEquals(this.PayeeCaptionField, value) != true)) {
                    this.PayeeCaptionField = value;
                    this.RaisePropertyChanged("PayeeCaption");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string PayeeCode {
            get {
                return this.PayeeCodeField;
            }
            set {
                if ((object.ReferenceEquals(this.PayeeCodeField, value) != true)) {
                    this.PayeeCodeField = value;
                    this.RaisePropertyChanged("PayeeCode");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public PerformStatus PerformStatus {
            get {
                return this.PerformStatusField;
            }
            set {
                if ((this.PerformStatusField.Equals(value) != true)) {
                    this.PerformStatusField = value;
                    this.RaisePropertyChanged("PerformStatus");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string PerformStatusText {
            get {
                return this.PerformStatusTextField;
            }
            set {
                if ((object.ReferenceEquals(this.PerformStatusTextField, value) != true)) {
                    this.PerformStatusTextField = value;
                    this.RaisePropertyChanged("PerformStatusText");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string PerformerCaption {
            get {
                return this.PerformerCaptionField;
            }
            set {
                if ((object.ReferenceEquals(this.PerformerCaptionField, value) != true)) {
                    this.PerformerCaptionField = value;
                    this.RaisePropertyChanged("PerformerCaption");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string PerformerCode {
            get {
                return this.PerformerCodeField;
            }
            set {
                if ((object.ReferenceEquals(this.PerformerCodeField, value) != true)) {
                    this.PerformerCodeField = value;
                    this.RaisePropertyChanged("PerformerCode");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public System.Nullable<System.DateTime> PlannedExecutionDate {
            get {
                return this.PlannedExecutionDateField;
            }
            set {
                if ((this.PlannedExecutionDateField.Equals(value) != true)) {
                    this.PlannedExecutionDateField = value;
                    this.RaisePropertyChanged("PlannedExecutionDate");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string PlannedExecutionNote {
            get {
                return this.PlannedExecutionNoteField;
            }
            set {
                if ((object.ReferenceEquals(this.PlannedExecutionNoteField, value) != true)) {
                    this.PlannedExecutionNoteField = value;
                    this.RaisePropertyChanged("PlannedExecutionNote");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(IsRequired=true)]
        public AssignmentSource PlatformSource {
            get {
                return this.PlatformSourceField;
            }
            set {
                if ((this.PlatformSourceField.Equals(value) != true)) {
                    this.PlatformSourceField = value;
                    this.RaisePropertyChanged("PlatformSource");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string PlatformSourceText {
            get {
                return this.PlatformSourceTextField;
            }
            set {
                if ((object.ReferenceEquals(this.PlatformSourceTextField, value) != true)) {
                    this.PlatformSourceTextField = value;
                    this.RaisePropertyChanged("PlatformSourceText");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(IsRequired=true)]
        public PrintStatus PrintStatus {
            get {
                return this.PrintStatusField;
            }
            set {
                if ((this.PrintStatusField.Equals(value) != true)) {
                    this.PrintStatusField = value;
                    this.RaisePropertyChanged("PrintStatus");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string PrintStatusText {
            get {
                return this.PrintStatusTextField;
            }
            set {
                if ((object.ReferenceEquals(this.PrintStatusTextField, value) != true)) {
                    this.PrintStatusTextField = value;
                    this.RaisePropertyChanged("PrintStatusText");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string PriorityCode {
            get {
                return this.PriorityCodeField;
            }
            set {
                if ((object.ReferenceEquals(this.PriorityCodeField, value) != true)) {
                    this.PriorityCodeField = value;
                    this.RaisePropertyChanged("PriorityCode");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public Project07491 Project {
            get {
                return this.ProjectField;
            }
            set {
                if ((object.ReferenceEquals(this.ProjectField, value) != true)) {
                    this.ProjectField = value;
                    this.RaisePropertyChanged("Project");
                }
            }
        }

        [System.Runtime.Serialization.DataMemberAttribute()]
        public decimal ProjectReportDebitingAmount {
            get {
                return this.ProjectReportDebitingAmountField;
            }
            set {
                if ((this.ProjectReportDebitingAmountField.Equals(value) != true)) {
                    this.ProjectReportDebitingAmountField = value;
                    this.RaisePropertyChanged("ProjectReportDebitingAmount");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public RealEstate07491 RealEstate {
            get {
                return this.RealEstateField;
            }
            set {
                if ((object.ReferenceEquals(this.RealEstateField, value) != true)) {
                    this.RealEstateField = value;
                    this.RaisePropertyChanged("RealEstate");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public System.Nullable<ObjectType> RealEstateObjectLevels {
            get {
                return this.RealEstateObjectLevelsField;
            }
            set {
                if ((this.RealEstateObjectLevelsField.Equals(value) != true)) {
                    this.RealEstateObjectLevelsField = value;
                    this.RaisePropertyChanged("RealEstateObjectLevels");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public System.Nullable<ObjectType> RealEstateObjectType {
            get {
                return this.RealEstateObjectTypeField;
            }
            set {
                if ((this.RealEstateObjectTypeField.Equals(value) != true)) {
                    this.RealEstateObjectTypeField = value;
                    this.RaisePropertyChanged("RealEstateObjectType");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string ResourceCaption {
            get {
                return this.ResourceCaptionField;
            }
            set {
                if ((object.ReferenceEquals(this.ResourceCaptionField, value) != true)) {
                    this.ResourceCaptionField = value;
                    this.RaisePropertyChanged("ResourceCaption");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string ResourceCode {
            get {
                return this.ResourceCodeField;
            }
            set {
                if ((object.ReferenceEquals(this.ResourceCodeField, value) != true)) {
                    this.ResourceCodeField = value;
                    this.RaisePropertyChanged("ResourceCode");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string ResourceGroupCaption {
            get {
                return this.ResourceGroupCaptionField;
            }
            set {
                if ((object.ReferenceEquals(this.ResourceGroupCaptionField, value) != true)) {
                    this.ResourceGroupCaptionField = value;
                    this.RaisePropertyChanged("ResourceGroupCaption");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string ResourceGroupCode {
            get {
                return this.ResourceGroupCodeField;
            }
            set {
                if ((object.ReferenceEquals(this.ResourceGroupCodeField, value) != true)) {
                    this.ResourceGroupCodeField = value;
                    this.RaisePropertyChanged("ResourceGroupCode");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string RowDescription {
            get {
                return this.RowDescriptionField;
            }
            set {
                if ((object.ReferenceEquals(this.RowDescriptionField, value) != true)) {
                    this.RowDescriptionField = value;
                    this.RaisePropertyChanged("RowDescription");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public AssignmentRow07491[] Rows {
            get {
                return this.RowsField;
            }
            set {
                if ((object.ReferenceEquals(this.RowsField, value) != true)) {
                    this.RowsField = value;
                    this.RaisePropertyChanged("Rows");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string SecondAffLevelCaption {
            get {
                return this.SecondAffLevelCaptionField;
            }
            set {
                if ((object.ReferenceEquals(this.SecondAffLevelCaptionField, value) != true)) {
                    this.SecondAffLevelCaptionField = value;
                    this.RaisePropertyChanged("SecondAffLevelCaption");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string SecondAffLevelCode {
            get {
                return this.SecondAffLevelCodeField;
            }
            set {
                if ((object.ReferenceEquals(this.SecondAffLevelCodeField, value) != true)) {
                    this.SecondAffLevelCodeField = value;
                    this.RaisePropertyChanged("SecondAffLevelCode");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string SoldAgreementCaption {
            get {
                return this.SoldAgreementCaptionField;
            }
            set {
                if ((object.ReferenceEquals(this.SoldAgreementCaptionField, value) != true)) {
                    this.SoldAgreementCaptionField = value;
                    this.RaisePropertyChanged("SoldAgreementCaption");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string SoldAgreementNumber {
            get {
                return this.SoldAgreementNumberField;
            }
            set {
                if ((object.ReferenceEquals(this.SoldAgreementNumberField, value) != true)) {
                    this.SoldAgreementNumberField = value;
                    this.RaisePropertyChanged("SoldAgreementNumber");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public System.Nullable<System.DateTime> StartDate {
            get {
                return this.StartDateField;
            }
            set {
                if ((this.StartDateField.Equals(value) != true)) {
                    this.StartDateField = value;
                    this.RaisePropertyChanged("StartDate");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public System.Nullable<System.DateTime> StartTime {
            get {
                return this.StartTimeField;
            }
            set {
                if ((this.StartTimeField.Equals(value) != true)) {
                    this.StartTimeField = value;
                    this.RaisePropertyChanged("StartTime");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(IsRequired=true)]
        public AssignmentStatus Status {
            get {
                return this.StatusField;
            }
            set {
                if ((this.StatusField.Equals(value) != true)) {
                    this.StatusField = value;
                    this.RaisePropertyChanged("Status");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public Log07491[] StatusChangeLogs {
            get {
                return this.StatusChangeLogsField;
            }
            set {
                if ((object.ReferenceEquals(this.StatusChangeLogsField, value) != true)) {
                    this.StatusChangeLogsField = value;
                    this.RaisePropertyChanged("StatusChangeLogs");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(IsRequired=true)]
        public string StatusText {
            get {
                return this.StatusTextField;
            }
            set {
                if ((object.ReferenceEquals(this.StatusTextField, value) != true)) {
                    this.StatusTextField = value;
                    this.RaisePropertyChanged("StatusText");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute(IsRequired=true)]
        public System.DateTime Time {
            get {
                return this.TimeField;
            }
            set {
                if ((this.TimeField.Equals(value) != true)) {
                    this.TimeField = value;
                    this.RaisePropertyChanged("Time");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string TypeCaption {
            get {
                return this.TypeCaptionField;
            }
            set {
                if ((object.ReferenceEquals(this.TypeCaptionField, value) != true)) {
                    this.TypeCaptionField = value;
                    this.RaisePropertyChanged("TypeCaption");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string UserSignature {
            get {
                return this.UserSignatureField;
            }
            set {
                if ((object.ReferenceEquals(this.UserSignatureField, value) != true)) {
                    this.UserSignatureField = value;
                    this.RaisePropertyChanged("UserSignature");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string WaitForCaption {
            get {
                return this.WaitForCaptionField;
            }
            set {
                if ((object.ReferenceEquals(this.WaitForCaptionField, value) != true)) {
                    this.WaitForCaptionField = value;
                    this.RaisePropertyChanged("WaitForCaption");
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
}
