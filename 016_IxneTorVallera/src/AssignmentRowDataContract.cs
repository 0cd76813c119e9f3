namespace IxneTor.Vallera {
    using System.Runtime.Serialization;
    
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.Runtime.Serialization.DataContractAttribute(Name="AssignmentRowDataContract", Namespace="http://incit.vallera.eu/data/")]
    public class AssignmentRowDataContract : EntityDataContractBaseOfAssignmentRowEntity {
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string CaptionField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string DetailCaptionField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string DetailCodeField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string DeviationNoticeField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string ErrorTypeCaptionField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string ErrorTypeCodeField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private bool IsPerformedField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string LocationCaptionField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string LocationCodeField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string MeasureCaptionField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string MeasureCodeField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string PartOfBuildingCaptionField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string PartOfBuildingCodeField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private byte PrintSortField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string RowSummaryField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string SplitResourceCaptionField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string SplitResourceCodeField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string SplitResourceGroupCaptionField;
        
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string SplitResourceGroupCodeField;
        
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
        public string DetailCaption {
            get {
                return this.DetailCaptionField;
            }
            set {
                if ((object.ReferenceEquals(this.DetailCaptionField, value) != true)) {
                    this.DetailCaptionField = value;
                    this.RaisePropertyChanged("DetailCaption");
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
        public string DeviationNotice {
            get {
                return this.DeviationNoticeField;
            }
            set {
                if ((object.ReferenceEquals(this.DeviationNoticeField, value) != true)) {
                    this.DeviationNoticeField = value;
                    this.RaisePropertyChanged("DeviationNotice");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string ErrorTypeCaption {
            get {
                return this.ErrorTypeCaptionField;
            }
            set {
                if ((object.ReferenceEquals(this.ErrorTypeCaptionField, value) != true)) {
                    this.ErrorTypeCaptionField = value;
                    this.RaisePropertyChanged("ErrorTypeCaption");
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
        public bool IsPerformed {
            get {
                return this.IsPerformedField;
            }
            set {
                if ((this.IsPerformedField.Equals(value) != true)) {
                    this.IsPerformedField = value;
                    this.RaisePropertyChanged("IsPerformed");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string LocationCaption {
            get {
                return this.LocationCaptionField;
            }
            set {
                if ((object.ReferenceEquals(this.LocationCaptionField, value) != true)) {
                    this.LocationCaptionField = value;
                    this.RaisePropertyChanged("LocationCaption");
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
        public string MeasureCaption {
            get {
                return this.MeasureCaptionField;
            }
            set {
                if ((object.ReferenceEquals(this.MeasureCaptionField, value) != true)) {
                    this.MeasureCaptionField = value;
                    this.RaisePropertyChanged("MeasureCaption");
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
        public string PartOfBuildingCaption {
            get {
                return this.PartOfBuildingCaptionField;
            }
            set {
                if ((object.ReferenceEquals(this.PartOfBuildingCaptionField, value) != true)) {
                    this.PartOfBuildingCaptionField = value;
                    this.RaisePropertyChanged("PartOfBuildingCaption");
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
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public byte PrintSort {
            get {
                return this.PrintSortField;
            }
            set {
                if ((this.PrintSortField.Equals(value) != true)) {
                    this.PrintSortField = value;
                    this.RaisePropertyChanged("PrintSort");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string RowSummary {
            get {
                return this.RowSummaryField;
            }
            set {
                if ((object.ReferenceEquals(this.RowSummaryField, value) != true)) {
                    this.RowSummaryField = value;
                    this.RaisePropertyChanged("RowSummary");
                }
            }
        }

        [System.Runtime.Serialization.DataMemberAttribute()]
        public string SplitResourceCaption {
            get {
                return this.SplitResourceCaptionField;
            }
            set {
                if ((object.ReferenceEquals(this.SplitResourceCaptionField, value) != true)) {
                    this.SplitResourceCaptionField = value;
                    this.RaisePropertyChanged("SplitResourceCaption");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string SplitResourceCode {
            get {
                return this.SplitResourceCodeField;
            }
            set {
                if ((object.ReferenceEquals(this.SplitResourceCodeField, value) != true)) {
                    this.SplitResourceCodeField = value;
                    this.RaisePropertyChanged("SplitResourceCode");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string SplitResourceGroupCaption {
            get {
                return this.SplitResourceGroupCaptionField;
            }
            set {
                if ((object.ReferenceEquals(this.SplitResourceGroupCaptionField, value) != true)) {
                    this.SplitResourceGroupCaptionField = value;
                    this.RaisePropertyChanged("SplitResourceGroupCaption");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string SplitResourceGroupCode {
            get {
                return this.SplitResourceGroupCodeField;
            }
            set {
                if ((object.ReferenceEquals(this.SplitResourceGroupCodeField, value) != true)) {
                    this.SplitResourceGroupCodeField = value;
                    this.RaisePropertyChanged("SplitResourceGroupCode");
                }
            }
        }
    }
}
