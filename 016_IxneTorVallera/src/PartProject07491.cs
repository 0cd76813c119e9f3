namespace IxneTor.Vallera
{
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [global::System.Runtime.Serialization.DataContractAttribute(Name="PartProject07491", Namespace="http://incit.vallera.eu/data/")]
    [global::System.SerializableAttribute()]
    public class PartProject07491 : object, global::System.Runtime.Serialization.IExtensibleDataObject, global::System.ComponentModel.INotifyPropertyChanged {
        
        [global::System.NonSerializedAttribute()]
        private global::System.Runtime.Serialization.ExtensionDataObject extensionDataField;
        
        [global::System.Runtime.Serialization.OptionalFieldAttribute()]
        private string BusinessResponsibleCaptionField;
        
        [global::System.Runtime.Serialization.OptionalFieldAttribute()]
        private string BusinessResponsibleCodeField;
        
        [global::System.Runtime.Serialization.OptionalFieldAttribute()]
        private string CaptionField;
        
        [global::System.Runtime.Serialization.OptionalFieldAttribute()]
        private System.Nullable<System.DateTime> ClosingDateField;
        
        [global::System.Runtime.Serialization.OptionalFieldAttribute()]
        private string ClosingUserIdField;
        
        [global::System.Runtime.Serialization.OptionalFieldAttribute()]
        private string ClosingUserSignatureField;
        
        [global::System.Runtime.Serialization.OptionalFieldAttribute()]
        private string CodeField;
        
        [global::System.Runtime.Serialization.OptionalFieldAttribute()]
        private System.Nullable<decimal> EstimatedCostField;
        
        [global::System.Runtime.Serialization.OptionalFieldAttribute()]
        private System.Nullable<int> EstimatedWorkTimeField;
        
        [global::System.Runtime.Serialization.OptionalFieldAttribute()]
        private bool HasReversedVatDutyField;
        
        [global::System.Runtime.Serialization.OptionalFieldAttribute()]
        private string IdField;
        
        [global::System.Runtime.Serialization.OptionalFieldAttribute()]
        private bool IsBundledField;
        
        [global::System.Runtime.Serialization.OptionalFieldAttribute()]
        private string KeyprprjField;
        
        [global::System.Runtime.Serialization.OptionalFieldAttribute()]
        private string MarkingField;
        
        [global::System.Runtime.Serialization.OptionalFieldAttribute()]
        private System.Nullable<int> OriginalEstimatedWorkTimeField;
        
        [global::System.Runtime.Serialization.OptionalFieldAttribute()]
        private string ParentPartProjectCaptionField;
        
        [global::System.Runtime.Serialization.OptionalFieldAttribute()]
        private string ParentPartProjectCodeField;
        
        [global::System.Runtime.Serialization.OptionalFieldAttribute()]
        private PartProjectKind PartProjectTypeField;
        
        [global::System.Runtime.Serialization.OptionalFieldAttribute()]
        private string PayeeCaptionField;
        
        [global::System.Runtime.Serialization.OptionalFieldAttribute()]
        private string PayeeCodeField;
        
        [global::System.Runtime.Serialization.OptionalFieldAttribute()]
        private string ProjectCaptionField;
        
        [global::System.Runtime.Serialization.OptionalFieldAttribute()]
        private string ProjectCodeField;
        
        [global::System.Runtime.Serialization.OptionalFieldAttribute()]
        private string ResponsibleCaptionField;
        
        [global::System.Runtime.Serialization.OptionalFieldAttribute()]
        private string ResponsibleCodeField;
        
        [global::System.Runtime.Serialization.OptionalFieldAttribute()]
        private PartProjectStatus StatusField;
        
        [global::System.Runtime.Serialization.OptionalFieldAttribute()]
        private string WaitOnPartProjectCaptionField;
        
        [global::System.Runtime.Serialization.OptionalFieldAttribute()]
        private string WaitOnPartProjectCodeField;
        
        [global::System.Runtime.Serialization.OptionalFieldAttribute()]
        private string YourReferenceCaptionField;
        
        [global::System.Runtime.Serialization.OptionalFieldAttribute()]
        private string YourReferenceCodeField;
        
        [global::System.ComponentModel.BrowsableAttribute(false)]
        public global::System.Runtime.Serialization.ExtensionDataObject ExtensionData {
            get {
                return this.extensionDataField;
            }
            set {
                this.extensionDataField = value;
            }
        }
        
        [global::System.Runtime.Serialization.DataMemberAttribute()]
        public string BusinessResponsibleCaption {
            get {
                return this.BusinessResponsibleCaptionField;
            }
            set {
                if ((object.ReferenceEquals(this.BusinessResponsibleCaptionField, value) != true)) {
                    this.BusinessResponsibleCaptionField = value;
                    this.RaisePropertyChanged("BusinessResponsibleCaption");
                }
            }
        }
        
        [global::System.Runtime.Serialization.DataMemberAttribute()]
        public string BusinessResponsibleCode {
            get {
                return this.BusinessResponsibleCodeField;
            }
            set {
                if ((object.ReferenceEquals(this.BusinessResponsibleCodeField, value) != true)) {
                    this.BusinessResponsibleCodeField = value;
                    this.RaisePropertyChanged("BusinessResponsibleCode");
                }
            }
        }
        
        [global::System.Runtime.Serialization.DataMemberAttribute()]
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
        
        [global::System.Runtime.Serialization.DataMemberAttribute()]
        public System.Nullable<System.DateTime> ClosingDate {
            get {
                return this.ClosingDateField;
            }
            set {
                if ((this.ClosingDateField.Equals(value) != true)) {
                    this.ClosingDateField = value;
                    this.RaisePropertyChanged("ClosingDate");
                }
            }
        }
        
        [global::System.Runtime.Serialization.DataMemberAttribute()]
        public string ClosingUserId {
            get {
                return this.ClosingUserIdField;
            }
            set {
                if ((object.ReferenceEquals(this.ClosingUserIdField, value) != true)) {
                    this.ClosingUserIdField = value;
                    this.RaisePropertyChanged("ClosingUserId");
                }
            }
        }
        
        [global::System.Runtime.Serialization.DataMemberAttribute()]
        public string ClosingUserSignature {
            get {
                return this.ClosingUserSignatureField;
            }
            set {
                if ((object.ReferenceEquals(this.ClosingUserSignatureField, value) != true)) {
                    this.ClosingUserSignatureField = value;
                    this.RaisePropertyChanged("ClosingUserSignature");
                }
            }
        }
        
        [global::System.Runtime.Serialization.DataMemberAttribute()]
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
        
        [global::System.Runtime.Serialization.DataMemberAttribute()]
        public System.Nullable<decimal> EstimatedCost {
            get {
                return this.EstimatedCostField;
            }
            set {
                if ((this.EstimatedCostField.Equals(value) != true)) {
                    this.EstimatedCostField = value;
                    this.RaisePropertyChanged("EstimatedCost");
                }
            }
        }
        
        [global::System.Runtime.Serialization.DataMemberAttribute()]
        public System.Nullable<int> EstimatedWorkTime {
            get {
                return this.EstimatedWorkTimeField;
            }
            set {
                if ((this.EstimatedWorkTimeField.Equals(value) != true)) {
                    this.EstimatedWorkTimeField = value;
                    this.RaisePropertyChanged("EstimatedWorkTime");
                }
            }
        }
        
        [global::System.Runtime.Serialization.DataMemberAttribute()]
        public bool HasReversedVatDuty {
            get {
                return this.HasReversedVatDutyField;
            }
            set {
                if ((this.HasReversedVatDutyField.Equals(value) != true)) {
                    this.HasReversedVatDutyField = value;
                    this.RaisePropertyChanged("HasReversedVatDuty");
                }
            }
        }
        
        [global::System.Runtime.Serialization.DataMemberAttribute()]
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
        
        [global::System.Runtime.Serialization.DataMemberAttribute()]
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
        
        [global::System.Runtime.Serialization.DataMemberAttribute()]
        public string Keyprprj {
            get {
                return this.KeyprprjField;
            }
            set {
                if ((object.ReferenceEquals(this.KeyprprjField, value) != true)) {
                    this.KeyprprjField = value;
                    this.RaisePropertyChanged("Keyprprj");
                }
            }
        }
        
        [global::System.Runtime.Serialization.DataMemberAttribute()]
        public string Marking {
            get {
                return this.MarkingField;
            }
            set {
                if ((object.ReferenceEquals(this.MarkingField, value) != true)) {
                    this.MarkingField = value;
                    this.RaisePropertyChanged("Marking");
                }
            }
        }
        
        [global::System.Runtime.Serialization.DataMemberAttribute()]
        public System.Nullable<int> OriginalEstimatedWorkTime {
            get {
                return this.OriginalEstimatedWorkTimeField;
            }
            set {
                if ((this.OriginalEstimatedWorkTimeField.Equals(value) != true)) {
                    this.OriginalEstimatedWorkTimeField = value;
                    this.RaisePropertyChanged("OriginalEstimatedWorkTime");
                }
            }
        }
        
        [global::System.Runtime.Serialization.DataMemberAttribute()]
        public string ParentPartProjectCaption {
            get {
                return this.ParentPartProjectCaptionField;
            }
            set {
                if ((object.ReferenceEquals(this.ParentPartProjectCaptionField, value) != true)) {
                    this.ParentPartProjectCaptionField = value;
                    this.RaisePropertyChanged("ParentPartProjectCaption");
                }
            }
        }
        
        [global::System.Runtime.Serialization.DataMemberAttribute()]
        public string ParentPartProjectCode {
            get {
                return this.ParentPartProjectCodeField;
            }
            set {
                if ((object.ReferenceEquals(this.ParentPartProjectCodeField, value) != true)) {
                    this.ParentPartProjectCodeField = value;
                    this.RaisePropertyChanged("ParentPartProjectCode");
                }
            }
        }
        
        [global::System.Runtime.Serialization.DataMemberAttribute()]
        public PartProjectKind PartProjectType {
            get {
                return this.PartProjectTypeField;
            }
            set {
                if ((this.PartProjectTypeField.Equals(value) != true)) {
                    this.PartProjectTypeField = value;
                    this.RaisePropertyChanged("PartProjectType");
                }
            }
        }
        
        [global::System.Runtime.Serialization.DataMemberAttribute()]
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
        
        [global::System.Runtime.Serialization.DataMemberAttribute()]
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
        
        [global::System.Runtime.Serialization.DataMemberAttribute()]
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
        
        [global::System.Runtime.Serialization.DataMemberAttribute()]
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
        
        [global::System.Runtime.Serialization.DataMemberAttribute()]
        public string ResponsibleCaption {
            get {
                return this.ResponsibleCaptionField;
            }
            set {
                if ((object.ReferenceEquals(this.ResponsibleCaptionField, value) != true)) {
                    this.ResponsibleCaptionField = value;
                    this.RaisePropertyChanged("ResponsibleCaption");
                }
            }
        }
        
        [global::System.Runtime.Serialization.DataMemberAttribute()]
        public string ResponsibleCode {
            get {
                return this.ResponsibleCodeField;
            }
            set {
                if ((object.ReferenceEquals(this.ResponsibleCodeField, value) != true)) {
                    this.ResponsibleCodeField = value;
                    this.RaisePropertyChanged("ResponsibleCode");
                }
            }
        }
        
        [global::System.Runtime.Serialization.DataMemberAttribute()]
        public PartProjectStatus Status {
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
        
        [global::System.Runtime.Serialization.DataMemberAttribute()]
        public string WaitOnPartProjectCaption {
            get {
                return this.WaitOnPartProjectCaptionField;
            }
            set {
                if ((object.ReferenceEquals(this.WaitOnPartProjectCaptionField, value) != true)) {
                    this.WaitOnPartProjectCaptionField = value;
                    this.RaisePropertyChanged("WaitOnPartProjectCaption");
                }
            }
        }
        
        [global::System.Runtime.Serialization.DataMemberAttribute()]
        public string WaitOnPartProjectCode {
            get {
                return this.WaitOnPartProjectCodeField;
            }
            set {
                if ((object.ReferenceEquals(this.WaitOnPartProjectCodeField, value) != true)) {
                    this.WaitOnPartProjectCodeField = value;
                    this.RaisePropertyChanged("WaitOnPartProjectCode");
                }
            }
        }
        
        [global::System.Runtime.Serialization.DataMemberAttribute()]
        public string YourReferenceCaption {
            get {
                return this.YourReferenceCaptionField;
            }
            set {
                if ((object.ReferenceEquals(this.YourReferenceCaptionField, value) != true)) {
                    this.YourReferenceCaptionField = value;
                    this.RaisePropertyChanged("YourReferenceCaption");
                }
            }
        }
        
        [global::System.Runtime.Serialization.DataMemberAttribute()]
        public string YourReferenceCode {
            get {
                return this.YourReferenceCodeField;
            }
            set {
                if ((object.ReferenceEquals(this.YourReferenceCodeField, value) != true)) {
                    this.YourReferenceCodeField = value;
                    this.RaisePropertyChanged("YourReferenceCode");
                }
            }
        }
        
        public event global::System.ComponentModel.PropertyChangedEventHandler PropertyChanged;
        
        protected void RaisePropertyChanged(string propertyName) {
            global::System.ComponentModel.PropertyChangedEventHandler propertyChanged = this.PropertyChanged;
            if ((propertyChanged != null)) {
                propertyChanged(this, new global::System.ComponentModel.PropertyChangedEventArgs(propertyName));
            }
        }
    }
}
