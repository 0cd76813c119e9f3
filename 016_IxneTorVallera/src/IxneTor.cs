namespace IxneTor.Vallera {
    using System.Runtime.Serialization;
    
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.Runtime.Serialization.DataContractAttribute(Name="RealEstate07491", Namespace="http://incit.vallera.eu/data/")]
    [System.SerializableAttribute()]
    public class RealEstate07491 : RentableRealEstateObject07491 {
    }
}
namespace IxneTor.Vallera {
    using System.Runtime.Serialization;
    
    
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.Runtime.Serialization.DataContractAttribute(Name="Project07491", Namespace="http://incit.vallera.eu/data/")]
    [System.SerializableAttribute()]
    public class Project07491 : object, System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged {
        
        [global::System.NonSerializedAttribute()]
        private System.Runtime.Serialization.ExtensionDataObject extensionDataField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private IxneTor.Vallera.ProjectBundle BundleField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string BundleTextField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string BusinessResponsibleCaptionField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string BusinessResponsibleCodeField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string CaptionField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string CategoryCaptionField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string CertificateRouteCaptionField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string CertificateRouteCodeField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private byte ChanceOfOrderField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private System.Nullable<System.DateTime> ClosingDateField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string ClosingSignatureField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string CodeField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string CompanyObjectCaptionField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string CompanyObjectCodeField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private System.Nullable<System.DateTime> EndingDateField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string ErrorReportPriorityCodeField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private System.Nullable<decimal> EstimatedCostField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private System.Nullable<int> EstimatedWorkTimeField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private bool HasCreatedDataField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string IdField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private decimal IncreaseOnExpenceField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private decimal IncreaseOnInvoiceField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private short InvoicingIntervalField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string InvoicingServiceAreaCaptionField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string InvoicingServiceAreaCodeField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private bool IsDebitedField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private bool IsDevelopmentProjectField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private bool IsInternalField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private bool IsInvoiceDebitedField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private bool IsPartProjectMandatoryField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string KeycmcmpField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string MarkingField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string ObjectLocationTextField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private IxneTor.Vallera.ProjectOrderResult OrderResultField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string OrderResultTextField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private decimal OrderValueField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private IxneTor.Vallera.PartProjectDebit PartProjectDebitField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string PartProjectDebitTextField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private System.Nullable<System.DateTime> PreliminaryEndingDateField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string ProjectInvoiceContentCaptionField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string ProjectReserverCaptionField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string ProjectReserverCodeField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string ProjectTransactionTypeCaptionField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private IxneTor.Vallera.ProjectUsage ProjectUsageField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string ProjectUsageTextField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private System.Nullable<System.DateTime> ReportingDateField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string ResponsibleCaptionField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string ResponsibleCodeField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private System.Nullable<System.DateTime> StartingDateField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private IxneTor.Vallera.ProjectStatus StatusField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string StatusTextField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string SummaryField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string YourReferenceCaptionField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string YourReferenceCodeField;
        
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
        public IxneTor.Vallera.ProjectBundle Bundle {
            get {
                return this.BundleField;
            }
            set {
                if ((this.BundleField.Equals(value) != true)) {
                    this.BundleField = value;
                    this.RaisePropertyChanged("Bundle");
                }
            }
        }

        [System.Runtime.Serialization.DataMemberAttribute()]
        public string BundleText {
            get {
                return this.BundleTextField;
            }
            set {
                if ((object.ReferenceEquals(this.BundleTextField, value) != true)) {
                    this.BundleTextField = value;
                    this.RaisePropertyChanged("BundleText");
                }
            }
        }

        [System.Runtime.Serialization.DataMemberAttribute()]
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
        
        [System.Runtime.Serialization.DataMemberAttribute()]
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
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string CertificateRouteCaption {
            get {
                return this.CertificateRouteCaptionField;
            }
            set {
                if ((object.ReferenceEquals(this.CertificateRouteCaptionField, value) != true)) {
                    this.CertificateRouteCaptionField = value;
                    this.RaisePropertyChanged("CertificateRouteCaption");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string CertificateRouteCode {
            get {
                return this.CertificateRouteCodeField;
            }
            set {
                if ((object.ReferenceEquals(this.CertificateRouteCodeField, value) != true)) {
                    this.CertificateRouteCodeField = value;
                    this.RaisePropertyChanged("CertificateRouteCode");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public byte ChanceOfOrder {
            get {
                return this.ChanceOfOrderField;
            }
            set {
                if ((this.ChanceOfOrderField.Equals(value) != true)) {
                    this.ChanceOfOrderField = value;
                    this.RaisePropertyChanged("ChanceOfOrder");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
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
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string ClosingSignature {
            get {
                return this.ClosingSignatureField;
            }
            set {
                if ((object.ReferenceEquals(this.ClosingSignatureField, value) != true)) {
                    this.ClosingSignatureField = value;
                    this.RaisePropertyChanged("ClosingSignature");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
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
        public System.Nullable<System.DateTime> EndingDate {
            get {
                return this.EndingDateField;
            }
            set {
                if ((this.EndingDateField.Equals(value) != true)) {
                    this.EndingDateField = value;
                    this.RaisePropertyChanged("EndingDate");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string ErrorReportPriorityCode {
            get {
                return this.ErrorReportPriorityCodeField;
            }
            set {
                if ((object.ReferenceEquals(this.ErrorReportPriorityCodeField, value) != true)) {
                    this.ErrorReportPriorityCodeField = value;
                    this.RaisePropertyChanged("ErrorReportPriorityCode");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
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
        
        [System.Runtime.Serialization.DataMemberAttribute()]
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
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public bool HasCreatedData {
            get {
                return this.HasCreatedDataField;
            }
            set {
                if ((this.HasCreatedDataField.Equals(value) != true)) {
                    this.HasCreatedDataField = value;
                    this.RaisePropertyChanged("HasCreatedData");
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
        public decimal IncreaseOnExpence {
            get {
                return this.IncreaseOnExpenceField;
            }
            set {
                if ((this.IncreaseOnExpenceField.Equals(value) != true)) {
                    this.IncreaseOnExpenceField = value;
                    this.RaisePropertyChanged("IncreaseOnExpence");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public decimal IncreaseOnInvoice {
            get {
                return this.IncreaseOnInvoiceField;
            }
            set {
                if ((this.IncreaseOnInvoiceField.Equals(value) != true)) {
                    this.IncreaseOnInvoiceField = value;
                    this.RaisePropertyChanged("IncreaseOnInvoice");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public short InvoicingInterval {
            get {
                return this.InvoicingIntervalField;
            }
            set {
                if ((this.InvoicingIntervalField.Equals(value) != true)) {
                    this.InvoicingIntervalField = value;
                    this.RaisePropertyChanged("InvoicingInterval");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string InvoicingServiceAreaCaption {
            get {
                return this.InvoicingServiceAreaCaptionField;
            }
            set {
                if ((object.ReferenceEquals(this.InvoicingServiceAreaCaptionField, value) != true)) {
                    this.InvoicingServiceAreaCaptionField = value;
                    this.RaisePropertyChanged("InvoicingServiceAreaCaption");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string InvoicingServiceAreaCode {
            get {
                return this.InvoicingServiceAreaCodeField;
            }
            set {
                if ((object.ReferenceEquals(this.InvoicingServiceAreaCodeField, value) != true)) {
                    this.InvoicingServiceAreaCodeField = value;
                    this.RaisePropertyChanged("InvoicingServiceAreaCode");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public bool IsDebited {
            get {
                return this.IsDebitedField;
            }
            set {
                if ((this.IsDebitedField.Equals(value) != true)) {
                    this.IsDebitedField = value;
                    this.RaisePropertyChanged("IsDebited");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public bool IsDevelopmentProject {
            get {
                return this.IsDevelopmentProjectField;
            }
            set {
                if ((this.IsDevelopmentProjectField.Equals(value) != true)) {
                    this.IsDevelopmentProjectField = value;
                    this.RaisePropertyChanged("IsDevelopmentProject");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public bool IsInternal {
            get {
                return this.IsInternalField;
            }
            set {
                if ((this.IsInternalField.Equals(value) != true)) {
                    this.IsInternalField = value;
                    this.RaisePropertyChanged("IsInternal");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public bool IsInvoiceDebited {
            get {
                return this.IsInvoiceDebitedField;
            }
            set {
                if ((this.IsInvoiceDebitedField.Equals(value) != true)) {
                    this.IsInvoiceDebitedField = value;
                    this.RaisePropertyChanged("IsInvoiceDebited");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public bool IsPartProjectMandatory {
            get {
                return this.IsPartProjectMandatoryField;
            }
            set {
                if ((this.IsPartProjectMandatoryField.Equals(value) != true)) {
                    this.IsPartProjectMandatoryField = value;
                    this.RaisePropertyChanged("IsPartProjectMandatory");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string Keycmcmp {
            get {
                return this.KeycmcmpField;
            }
            set {
                if ((object.ReferenceEquals(this.KeycmcmpField, value) != true)) {
                    this.KeycmcmpField = value;
                    this.RaisePropertyChanged("Keycmcmp");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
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
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string ObjectLocationText {
            get {
                return this.ObjectLocationTextField;
            }
            set {
                if ((object.ReferenceEquals(this.ObjectLocationTextField, value) != true)) {
                    this.ObjectLocationTextField = value;
                    this.RaisePropertyChanged("ObjectLocationText");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public IxneTor.Vallera.ProjectOrderResult OrderResult {
            get {
                return this.OrderResultField;
            }
            set {
                if ((this.OrderResultField.Equals(value) != true)) {
                    this.OrderResultField = value;
                    this.RaisePropertyChanged("OrderResult");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string OrderResultText {
            get {
                return this.OrderResultTextField;
            }
            set {
                if ((object.ReferenceEquals(this.OrderResultTextField, value) != true)) {
                    this.OrderResultTextField = value;
                    this.RaisePropertyChanged("OrderResultText");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public decimal OrderValue {
            get {
                return this.OrderValueField;
            }
            set {
                if ((this.OrderValueField.Equals(value) != true)) {
                    this.OrderValueField = value;
                    this.RaisePropertyChanged("OrderValue");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public IxneTor.Vallera.PartProjectDebit PartProjectDebit {
            get {
                return this.PartProjectDebitField;
            }
            set {
                if ((this.PartProjectDebitField.Equals(value) != true)) {
                    this.PartProjectDebitField = value;
                    this.RaisePropertyChanged("PartProjectDebit");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string PartProjectDebitText {
            get {
                return this.PartProjectDebitTextField;
            }
            set {
                if ((object.ReferenceEquals(this.PartProjectDebitTextField, value) != true)) {
                    this.PartProjectDebitTextField = value;
                    this.RaisePropertyChanged("PartProjectDebitText");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public System.Nullable<System.DateTime> PreliminaryEndingDate {
            get {
                return this.PreliminaryEndingDateField;
            }
            set {
                if ((this.PreliminaryEndingDateField.Equals(value) != true)) {
                    this.PreliminaryEndingDateField = value;
                    this.RaisePropertyChanged("PreliminaryEndingDate");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string ProjectInvoiceContentCaption {
            get {
                return this.ProjectInvoiceContentCaptionField;
            }
            set {
                if ((object.ReferenceEquals(this.ProjectInvoiceContentCaptionField, value) != true)) {
                    this.ProjectInvoiceContentCaptionField = value;
                    this.RaisePropertyChanged("ProjectInvoiceContentCaption");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string ProjectReserverCaption {
            get {
                return this.ProjectReserverCaptionField;
            }
            set {
                if ((object.ReferenceEquals(this.ProjectReserverCaptionField, value) != true)) {
                    this.ProjectReserverCaptionField = value;
                    this.RaisePropertyChanged("ProjectReserverCaption");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string ProjectReserverCode {
            get {
                return this.ProjectReserverCodeField;
            }
            set {
                if ((object.ReferenceEquals(this.ProjectReserverCodeField, value) != true)) {
                    this.ProjectReserverCodeField = value;
                    this.RaisePropertyChanged("ProjectReserverCode");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string ProjectTransactionTypeCaption {
            get {
                return this.ProjectTransactionTypeCaptionField;
            }
            set {
                if ((object.ReferenceEquals(this.ProjectTransactionTypeCaptionField, value) != true)) {
                    this.ProjectTransactionTypeCaptionField = value;
                    this.RaisePropertyChanged("ProjectTransactionTypeCaption");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public IxneTor.Vallera.ProjectUsage ProjectUsage {
            get {
                return this.ProjectUsageField;
            }
            set {
                if ((this.ProjectUsageField.Equals(value) != true)) {
                    this.ProjectUsageField = value;
                    this.RaisePropertyChanged("ProjectUsage");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string ProjectUsageText {
            get {
                return this.ProjectUsageTextField;
            }
            set {
                if ((object.ReferenceEquals(this.ProjectUsageTextField, value) != true)) {
                    this.ProjectUsageTextField = value;
                    this.RaisePropertyChanged("ProjectUsageText");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public System.Nullable<System.DateTime> ReportingDate {
            get {
                return this.ReportingDateField;
            }
            set {
                if ((this.ReportingDateField.Equals(value) != true)) {
                    this.ReportingDateField = value;
                    this.RaisePropertyChanged("ReportingDate");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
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
        
        [System.Runtime.Serialization.DataMemberAttribute()]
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
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public System.Nullable<System.DateTime> StartingDate {
            get {
                return this.StartingDateField;
            }
            set {
                if ((this.StartingDateField.Equals(value) != true)) {
                    this.StartingDateField = value;
                    this.RaisePropertyChanged("StartingDate");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public IxneTor.Vallera.ProjectStatus Status {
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
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string Summary {
            get {
                return this.SummaryField;
            }
            set {
                if ((object.ReferenceEquals(this.SummaryField, value) != true)) {
                    this.SummaryField = value;
                    this.RaisePropertyChanged("Summary");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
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
        
        [System.Runtime.Serialization.DataMemberAttribute()]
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
        
        public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;

        protected void RaisePropertyChanged(string propertyName)
        {
            System.ComponentModel.PropertyChangedEventHandler propertyChanged = this.PropertyChanged;
            if ((propertyChanged != null))
            {
                propertyChanged(this, new System.ComponentModel.PropertyChangedEventArgs(propertyName));
            }
        }
    }
}
