/*
 * Holds one assignment record as a serializable data contract: codes with their captions, status
 * values with companion text, dates and times, flags, and arrays of rows and status-change logs.
 * Each public property wraps a private backing field. Its setter stores a new value only when it
 * differs from the stored one, then calls RaisePropertyChanged with the property's own name.
 * Strings and arrays count as changed when the reference differs; all other values are compared
 * with Equals. Eleven members are required for data-contract deserialization, and their backing
 * fields are exactly the ones without OptionalField.
 */
namespace IxneTor.Vallera
{
    using System;
    using System.Diagnostics;
    using System.Xml.Serialization;
    using System.Xml.Schema;
    using System.ComponentModel;
    using System.Runtime.Serialization;
    using System.ServiceModel;
    
    
    /// <summary>
    /// Makes the debugger step over these accessors instead of into them, so stepping through code
    /// that reads or writes an assignment does not stop in each getter and setter.
    /// </summary>
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.Runtime.Serialization.DataContractAttribute(Name="AssignmentDataContractBaseOfAssignmentRealEstateObjectEntity", Namespace="http://incit.vallera.eu/data/")]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(AssignmentRealEstateObjectDataContractBaseOfAssignmentRealEstateObjectEntity))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(Assignment))]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.SerializableAttribute()]
    public class AssignmentDataContractBaseOfAssignmentRealEstateObjectEntity : EntityDataContractBaseOfAssignmentRealEstateObjectEntity {
        
        /// <summary>
        /// OptionalField lets a formatter stream that lacks this field still deserialize, leaving
        /// the field null. Every backing field below that carries the marker behaves the same way
        /// with its own default (null, false or an empty Nullable).
        /// </summary>
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string AccessObjectCaptionField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string AdministratorCaptionField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string AdministratorCodeField;
        
        /// <summary>
        /// One of the eleven backing fields with no OptionalField marker; its property is
        /// IsRequired, so this value is mandatory under both serialization routes.
        /// </summary>
        private AssignmentType AssignmentTypeField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string AssignmentTypeTextField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string CaptionField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string CategoryCaptionField;
        
        /// <summary>
        /// Required like AssignmentTypeField, but as a string it can still be null. IsRequired only
        /// demands that the element be present, and a nil element reads back as null, so code that
        /// uses Code must handle null.
        /// </summary>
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
        private string CostAreaField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string CostAreaCaptionField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string CreatorCaptionField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string CreatorCodeField;
        
        /// <summary>
        /// Required, non-nullable DateTime. If it is never assigned it stays at DateTime.MinValue,
        /// which is then sent as a real value because a DateTime cannot be left out.
        /// </summary>
        private System.DateTime DateField;
        
        /// <summary>
        /// Required deduction value. DeductionTextField below is optional, so incoming data may
        /// carry the value without its text.
        /// </summary>
        private AssignmentDeductionKind DeductionField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string DeductionTextField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string DescriptionField;
        
        /// <summary>
        /// Nullable, unlike the required Date and Time: the due date and the due time are kept in
        /// two separate fields, and either may be absent while the other is set.
        /// </summary>
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private System.Nullable<System.DateTime> DueDateField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private System.Nullable<System.DateTime> DueTimeField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private System.Nullable<System.DateTime> EndDateField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private System.Nullable<System.DateTime> EndTimeField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string InvoiceInformationField;
        
        /// <summary>
        /// Holds the InvoiceReceiver value; it is compared with Equals in its setter, while
        /// InvoiceReceiverTextField is compared by reference.
        /// </summary>
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private InvoiceReceiver InvoiceReceiverField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string InvoiceReceiverTextField;
        
        /// <summary>
        /// Optional flag kept apart from the required IsBlockedField below. Neither setter reads or
        /// writes the other flag, so they can disagree.
        /// </summary>
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private bool IsAssignmentBlockedField;
        
        /// <summary>
        /// Required flag; deserialization fails when its element is missing, whereas a missing
        /// IsAssignmentBlocked element just leaves false.
        /// </summary>
        private bool IsBlockedField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private bool IsBundledField;
        
        /// <summary>
        /// Required flag with no optional counterpart in this contract.
        /// </summary>
        private bool IsWarrantyField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string LocationNoticeField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string ModuleCaptionField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string NotifierCaptionField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string NotifierCodeField;
        
        /// <summary>
        /// Plain string with no format check in its setter; any value, including null, is stored as
        /// given.
        /// </summary>
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string NotifierCurrentElectronicAddressField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string NotifierCurrentPhoneNumberField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string NotifierIdField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string NotifierReferenceField;
        
        /// <summary>
        /// Optional flag: when its element is absent it stays false, so a missing value and an
        /// explicit false cannot be told apart after deserialization.
        /// </summary>
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private bool OrderCreatedField;
        
        /// <summary>
        /// Nullable int; null is a real state here and is distinct from 0.
        /// </summary>
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private System.Nullable<int> PartProjectEstimatedTimeField;
        
        /// <summary>
        /// Optional flag, so the same missing-versus-false ambiguity applies as for
        /// OrderCreatedField.
        /// </summary>
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private bool PartProjectHasReversedVatDutyField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string PartProjectMarkingField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private System.Nullable<int> PartProjectOriginalEstimatedWorkTimeField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string PartProjectResponsibleCaptionField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string PartProjectResponsibleCodeField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string PartProjectYourReferenceCaptionField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string PartProjectYourReferenceCodeField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string PayeeCaptionField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string PayeeCodeField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private PerformStatus PerformStatusField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string PerformStatusTextField;
        
        /// <summary>
        /// Required source value; PlatformSourceTextField after it is optional.
        /// </summary>
        private AssignmentSource PlatformSourceField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string PlatformSourceTextField;
        
        /// <summary>
        /// Required print-status value.
        /// </summary>
        private PrintStatus PrintStatusField;
        
        /// <summary>
        /// The only companion text field that is required and lacks OptionalField. The other text
        /// companions (AssignmentTypeText, CommunicationStatusText, DeductionText,
        /// InvoiceReceiverText, PerformStatusText, PlatformSourceText, StatusText) are optional.
        /// </summary>
        private string PrintStatusTextField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string PriorityCodeField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string ProjectCaptionField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string ProjectCodeField;
        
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
        
        /// <summary>
        /// Array of row contracts; it starts as null, not empty, when no rows are deserialized or
        /// assigned.
        /// </summary>
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private AssignmentRowDataContract[] RowsField;
        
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
        
        /// <summary>
        /// Required status value; StatusTextField and StatusChangeLogsField are independent of it
        /// and are not updated when it changes.
        /// </summary>
        private AssignmentStatus StatusField;
        
        /// <summary>
        /// Array of status-change log entries; null when absent.
        /// </summary>
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private LogDataContract[] StatusChangeLogsField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string StatusTextField;
        
        /// <summary>
        /// Required DateTime kept separate from DateField; like Date it defaults to
        /// DateTime.MinValue when never set.
        /// </summary>
        private System.DateTime TimeField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string UserSignatureField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string WaitForCaptionField;
        
        /// <summary>
        /// DataMember has no Order here or below, so the data-contract serializer writes base-class
        /// members first and then these members in alphabetical order of name. The properties in
        /// this file already follow that order.
        /// </summary>
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string AccessObjectCaption {
            get {
                return this.AccessObjectCaptionField;
            }
            set {
                // Strings are compared by reference, not by content. For example, after Caption =
                // "A", assigning another string instance that also reads "A" passes this check, so
                // the field is replaced and the change call fires again. Assigning the very same
                // instance, or null over null, does nothing.
                if ((object.ReferenceEquals(this.AccessObjectCaptionField, value) != true)) {
                    this.AccessObjectCaptionField = value;
                    // The name is a string literal, so renaming this property without also
                    // changing the literal makes the change call report the old name.
                    this.RaisePropertyChanged("AccessObjectCaption");
                }
            }
        }
        
        /// <summary>
        /// Caption half of the administrator pair; setting it does not touch AdministratorCode, so
        /// a caller that changes one must set the other itself.
        /// </summary>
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
        
        /// <summary>
        /// Code half of the administrator pair, compared by reference like every string setter
        /// here.
        /// </summary>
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
        
        /// <summary>
        /// IsRequired makes the data-contract serializer reject incoming XML that lacks this
        /// element, so a peer that leaves it out fails to deserialize the whole assignment.
        /// </summary>
        [System.Runtime.Serialization.DataMemberAttribute(IsRequired=true)]
        public AssignmentType AssignmentType {
            get {
                return this.AssignmentTypeField;
            }
            set {
                // Non-reference values are compared with Equals, so assigning a value equal to the
                // stored one stores nothing and raises no change call.
                if ((this.AssignmentTypeField.Equals(value) != true)) {
                    this.AssignmentTypeField = value;
                    this.RaisePropertyChanged("AssignmentType");
                }
            }
        }
        
        /// <summary>
        /// Companion text for AssignmentType. Setting AssignmentType does not update it; the two
        /// are only as consistent as the caller makes them.
        /// </summary>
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
        
        /// <summary>
        /// Optional caption; it is null until it is set or deserialized.
        /// </summary>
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
        
        /// <summary>
        /// Required like AssignmentType, but a nil value is still accepted on read, as noted at its
        /// backing field.
        /// </summary>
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
        
        /// <summary>
        /// Optional status value, compared with Equals in its setter below.
        /// </summary>
        [System.Runtime.Serialization.DataMemberAttribute()]
        public MobileStatus CommunicationStatus {
            get {
                return this.CommunicationStatusField;
            }
            set {
                // If CommunicationStatus is absent from incoming data the field keeps its default,
                // and assigning that same default later raises no change call because the values
                // are equal.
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
        
        /// <summary>
        /// Caption half of the company-object pair; CompanyObjectCode is set on its own.
        /// </summary>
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
        
        /// <summary>
        /// The cost-area value and its caption are separate properties; neither setter derives one
        /// from the other.
        /// </summary>
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string CostArea {
            get {
                return this.CostAreaField;
            }
            set {
                if ((object.ReferenceEquals(this.CostAreaField, value) != true)) {
                    this.CostAreaField = value;
                    this.RaisePropertyChanged("CostArea");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string CostAreaCaption {
            get {
                return this.CostAreaCaptionField;
            }
            set {
                if ((object.ReferenceEquals(this.CostAreaCaptionField, value) != true)) {
                    this.CostAreaCaptionField = value;
                    this.RaisePropertyChanged("CostAreaCaption");
                }
            }
        }
        
        /// <summary>
        /// Creator caption and code, like the other caption and code pairs, are not synchronized.
        /// </summary>
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string CreatorCaption {
            get {
                return this.CreatorCaptionField;
            }
            set {
                if ((object.ReferenceEquals(this.CreatorCaptionField, value) != true)) {
                    this.CreatorCaptionField = value;
                    this.RaisePropertyChanged("CreatorCaption");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string CreatorCode {
            get {
                return this.CreatorCodeField;
            }
            set {
                if ((object.ReferenceEquals(this.CreatorCodeField, value) != true)) {
                    this.CreatorCodeField = value;
                    this.RaisePropertyChanged("CreatorCode");
                }
            }
        }
        
        /// <summary>
        /// Required timestamp part; the separate Time property below holds a second required
        /// DateTime.
        /// </summary>
        [System.Runtime.Serialization.DataMemberAttribute(IsRequired=true)]
        public System.DateTime Date {
            get {
                return this.DateField;
            }
            set {
                // DateTime.Equals compares ticks only and ignores Kind. For example, replacing a
                // Local value with a Utc value that has the same ticks counts as unchanged, so the
                // stored Kind stays Local and no change call is made.
                if ((this.DateField.Equals(value) != true)) {
                    this.DateField = value;
                    this.RaisePropertyChanged("Date");
                }
            }
        }
        
        /// <summary>
        /// Required value; the matching DeductionText is optional and is not updated here.
        /// </summary>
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
        
        /// <summary>
        /// Free-text description with no length or content check; RowDescription further down is a
        /// separate string.
        /// </summary>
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
        
        /// <summary>
        /// Optional nullable date; absence in incoming data leaves null.
        /// </summary>
        [System.Runtime.Serialization.DataMemberAttribute()]
        public System.Nullable<System.DateTime> DueDate {
            get {
                return this.DueDateField;
            }
            set {
                // Nullable equality treats two empty values as equal and compares the contained
                // dates otherwise. So null over null does nothing, while null to a date or a date
                // to null stores the value and raises the change call.
                if ((this.DueDateField.Equals(value) != true)) {
                    this.DueDateField = value;
                    this.RaisePropertyChanged("DueDate");
                }
            }
        }
        
        /// <summary>
        /// Due time is held apart from DueDate; setting one leaves the other as it was.
        /// </summary>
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
        
        /// <summary>
        /// End date and EndTime form another independent pair of nullable values.
        /// </summary>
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
        
        /// <summary>
        /// No ordering check links EndTime to StartTime or EndDate to StartDate; any combination is
        /// stored.
        /// </summary>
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
        public string InvoiceInformation {
            get {
                return this.InvoiceInformationField;
            }
            set {
                if ((object.ReferenceEquals(this.InvoiceInformationField, value) != true)) {
                    this.InvoiceInformationField = value;
                    this.RaisePropertyChanged("InvoiceInformation");
                }
            }
        }
        
        /// <summary>
        /// Optional value compared with Equals; InvoiceReceiverText is its separate companion.
        /// </summary>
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
        
        /// <summary>
        /// Optional flag; see IsBlocked for the required flag kept beside it.
        /// </summary>
        [System.Runtime.Serialization.DataMemberAttribute()]
        public bool IsAssignmentBlocked {
            get {
                return this.IsAssignmentBlockedField;
            }
            set {
                // A bool changes only on a real flip; assigning true over true raises nothing.
                if ((this.IsAssignmentBlockedField.Equals(value) != true)) {
                    this.IsAssignmentBlockedField = value;
                    this.RaisePropertyChanged("IsAssignmentBlocked");
                }
            }
        }
        
        /// <summary>
        /// Required flag; a missing element makes deserialization fail instead of defaulting to
        /// false.
        /// </summary>
        [System.Runtime.Serialization.DataMemberAttribute(IsRequired=true)]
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
        public bool IsBundled {
            get {
                return this.IsBundledField;
            }
            set {
                if ((this.IsBundledField.Equals(value) != true)) {
                    this.IsBundledField = value;
                    this.RaisePropertyChanged("IsBundled");
                }
            }
        }
        
        /// <summary>
        /// Required flag, so every incoming assignment must state it explicitly.
        /// </summary>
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
        
        /// <summary>
        /// Optional free text; null when absent.
        /// </summary>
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
        
        /// <summary>
        /// Notifier caption, code, id, reference and contact fields are all independent strings,
        /// with no setter reading another.
        /// </summary>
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
        
        /// <summary>
        /// Stored exactly as given; no format check is applied.
        /// </summary>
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
        
        /// <summary>
        /// Stored exactly as given, like the electronic address above.
        /// </summary>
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
        public string NotifierId {
            get {
                return this.NotifierIdField;
            }
            set {
                if ((object.ReferenceEquals(this.NotifierIdField, value) != true)) {
                    this.NotifierIdField = value;
                    this.RaisePropertyChanged("NotifierId");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string NotifierReference {
            get {
                return this.NotifierReferenceField;
            }
            set {
                if ((object.ReferenceEquals(this.NotifierReferenceField, value) != true)) {
                    this.NotifierReferenceField = value;
                    this.RaisePropertyChanged("NotifierReference");
                }
            }
        }
        
        /// <summary>
        /// Optional flag; on a deserialized object it reads false both when the data said false and
        /// when the element was missing.
        /// </summary>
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
        
        /// <summary>
        /// Optional nullable int, kept apart from PartProjectOriginalEstimatedWorkTime.
        /// </summary>
        [System.Runtime.Serialization.DataMemberAttribute()]
        public System.Nullable<int> PartProjectEstimatedTime {
            get {
                return this.PartProjectEstimatedTimeField;
            }
            set {
                // Nullable equality: assigning 0 over null counts as a change and raises the call,
                // while null over null or 5 over 5 does not.
                if ((this.PartProjectEstimatedTimeField.Equals(value) != true)) {
                    this.PartProjectEstimatedTimeField = value;
                    this.RaisePropertyChanged("PartProjectEstimatedTime");
                }
            }
        }
        
        /// <summary>
        /// Optional flag, defaulting to false when absent.
        /// </summary>
        [System.Runtime.Serialization.DataMemberAttribute()]
        public bool PartProjectHasReversedVatDuty {
            get {
                return this.PartProjectHasReversedVatDutyField;
            }
            set {
                if ((this.PartProjectHasReversedVatDutyField.Equals(value) != true)) {
                    this.PartProjectHasReversedVatDutyField = value;
                    this.RaisePropertyChanged("PartProjectHasReversedVatDuty");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string PartProjectMarking {
            get {
                return this.PartProjectMarkingField;
            }
            set {
                if ((object.ReferenceEquals(this.PartProjectMarkingField, value) != true)) {
                    this.PartProjectMarkingField = value;
                    this.RaisePropertyChanged("PartProjectMarking");
                }
            }
        }
        
        /// <summary>
        /// Second nullable int; nothing here ties its value to PartProjectEstimatedTime.
        /// </summary>
        [System.Runtime.Serialization.DataMemberAttribute()]
        public System.Nullable<int> PartProjectOriginalEstimatedWorkTime {
            get {
                return this.PartProjectOriginalEstimatedWorkTimeField;
            }
            set {
                // Same nullable comparison as PartProjectEstimatedTime: an empty value and 0 are
                // different.
                if ((this.PartProjectOriginalEstimatedWorkTimeField.Equals(value) != true)) {
                    this.PartProjectOriginalEstimatedWorkTimeField = value;
                    this.RaisePropertyChanged("PartProjectOriginalEstimatedWorkTime");
                }
            }
        }
        
        /// <summary>
        /// Responsible caption and code for the part project are set independently.
        /// </summary>
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string PartProjectResponsibleCaption {
            get {
                return this.PartProjectResponsibleCaptionField;
            }
            set {
                if ((object.ReferenceEquals(this.PartProjectResponsibleCaptionField, value) != true)) {
                    this.PartProjectResponsibleCaptionField = value;
                    this.RaisePropertyChanged("PartProjectResponsibleCaption");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string PartProjectResponsibleCode {
            get {
                return this.PartProjectResponsibleCodeField;
            }
            set {
                if ((object.ReferenceEquals(this.PartProjectResponsibleCodeField, value) != true)) {
                    this.PartProjectResponsibleCodeField = value;
                    this.RaisePropertyChanged("PartProjectResponsibleCode");
                }
            }
        }
        
        /// <summary>
        /// Your-reference caption and code are another unsynchronized pair.
        /// </summary>
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string PartProjectYourReferenceCaption {
            get {
                return this.PartProjectYourReferenceCaptionField;
            }
            set {
                if ((object.ReferenceEquals(this.PartProjectYourReferenceCaptionField, value) != true)) {
                    this.PartProjectYourReferenceCaptionField = value;
                    this.RaisePropertyChanged("PartProjectYourReferenceCaption");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string PartProjectYourReferenceCode {
            get {
                return this.PartProjectYourReferenceCodeField;
            }
            set {
                if ((object.ReferenceEquals(this.PartProjectYourReferenceCodeField, value) != true)) {
                    this.PartProjectYourReferenceCodeField = value;
                    this.RaisePropertyChanged("PartProjectYourReferenceCode");
                }
            }
        }
        
        /// <summary>
        /// Payee caption and PayeeCode are set independently.
        /// </summary>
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
        
        /// <summary>
        /// Optional status value; PerformStatusText is its separate companion.
        /// </summary>
        [System.Runtime.Serialization.DataMemberAttribute()]
        public PerformStatus PerformStatus {
            get {
                return this.PerformStatusField;
            }
            set {
                // Compared with Equals, so re-assigning the current value raises nothing.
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
        
        /// <summary>
        /// Required, unlike its optional text companion PlatformSourceText.
        /// </summary>
        [System.Runtime.Serialization.DataMemberAttribute(IsRequired=true)]
        public AssignmentSource PlatformSource {
            get {
                return this.PlatformSourceField;
            }
            set {
                // An unchanged source value is neither stored again nor announced.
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
        
        /// <summary>
        /// Required print-status value.
        /// </summary>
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
        
        /// <summary>
        /// Required even though it is a text companion; a peer that omits this element cannot send
        /// an assignment that deserializes.
        /// </summary>
        [System.Runtime.Serialization.DataMemberAttribute(IsRequired=true)]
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
        
        /// <summary>
        /// Optional code string, stored as given with no range check.
        /// </summary>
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
        
        /// <summary>
        /// Project caption and ProjectCode are independent properties.
        /// </summary>
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string ProjectCaption {
            get {
                return this.ProjectCaptionField;
            }
            set {
                if ((object.ReferenceEquals(this.ProjectCaptionField, value) != true)) {
                    this.ProjectCaptionField = value;
                    this.RaisePropertyChanged("ProjectCaption");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string ProjectCode {
            get {
                return this.ProjectCodeField;
            }
            set {
                if ((object.ReferenceEquals(this.ProjectCodeField, value) != true)) {
                    this.ProjectCodeField = value;
                    this.RaisePropertyChanged("ProjectCode");
                }
            }
        }
        
        /// <summary>
        /// Resource and resource-group captions and codes are four independent strings.
        /// </summary>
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
        
        /// <summary>
        /// Optional text held apart from Description; neither setter touches the other.
        /// </summary>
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
        
        /// <summary>
        /// The getter returns the stored array itself. Editing its elements changes this object's
        /// rows without a change call; to raise one, assign a different array.
        /// </summary>
        [System.Runtime.Serialization.DataMemberAttribute()]
        public AssignmentRowDataContract[] Rows {
            get {
                return this.RowsField;
            }
            set {
                // Reference comparison: assigning the same array instance after editing it raises
                // nothing, while assigning a new array with identical contents does.
                if ((object.ReferenceEquals(this.RowsField, value) != true)) {
                    this.RowsField = value;
                    this.RaisePropertyChanged("Rows");
                }
            }
        }
        
        /// <summary>
        /// Caption and code for the second level are set independently.
        /// </summary>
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
        
        /// <summary>
        /// Sold-agreement caption and number are separate strings.
        /// </summary>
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
        
        /// <summary>
        /// Optional nullable start date, paired with StartTime in the same way DueDate pairs with
        /// DueTime.
        /// </summary>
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
        
        /// <summary>
        /// Start time is stored apart from StartDate, and nothing checks it against EndTime.
        /// </summary>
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
        
        /// <summary>
        /// Required status. Changing it adds no entry to StatusChangeLogs and does not update
        /// StatusText; both must be set by the caller.
        /// </summary>
        [System.Runtime.Serialization.DataMemberAttribute(IsRequired=true)]
        public AssignmentStatus Status {
            get {
                return this.StatusField;
            }
            set {
                // Equal status values are ignored, so setting the current status again produces no
                // change call.
                if ((this.StatusField.Equals(value) != true)) {
                    this.StatusField = value;
                    this.RaisePropertyChanged("Status");
                }
            }
        }
        
        /// <summary>
        /// The getter hands out the stored log array, so edits to its entries bypass the change
        /// call, as with Rows.
        /// </summary>
        [System.Runtime.Serialization.DataMemberAttribute()]
        public LogDataContract[] StatusChangeLogs {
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
        
        /// <summary>
        /// Optional text companion to Status.
        /// </summary>
        [System.Runtime.Serialization.DataMemberAttribute()]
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
        
        /// <summary>
        /// Required DateTime held apart from Date; both must be present in incoming data.
        /// </summary>
        [System.Runtime.Serialization.DataMemberAttribute(IsRequired=true)]
        public System.DateTime Time {
            get {
                return this.TimeField;
            }
            set {
                // Like Date, compared by ticks only, so a change of Kind alone is ignored.
                if ((this.TimeField.Equals(value) != true)) {
                    this.TimeField = value;
                    this.RaisePropertyChanged("Time");
                }
            }
        }
        
        /// <summary>
        /// Optional string, stored as given.
        /// </summary>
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
        
        /// <summary>
        /// Last optional caption in the contract, following the same reference-compare-then-notify
        /// pattern as every string property above.
        /// </summary>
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
    }
}
