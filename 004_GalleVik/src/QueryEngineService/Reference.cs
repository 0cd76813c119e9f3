namespace GalleVik.QueryEngineService {
    using System;

    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.2612.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://services.agresso.com/QueryEngineService/QueryEngineV201101")]
    public partial class WSCredentials : object, System.ComponentModel.INotifyPropertyChanged {
        
        private string usernameField;
        
        private string clientField;
        
        private string passwordField;
        
        [System.Xml.Serialization.XmlElementAttribute(Order=0)]
        public string Username {
            get {
                return this.usernameField;
            }
            set {
                this.usernameField = value;
                this.RaisePropertyChanged("Username");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=1)]
        public string Client {
            get {
                return this.clientField;
            }
            set {
                this.clientField = value;
                this.RaisePropertyChanged("Client");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=2)]
        public string Password {
            get {
                return this.passwordField;
            }
            set {
                this.passwordField = value;
                this.RaisePropertyChanged("Password");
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
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.2612.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://services.agresso.com/QueryEngineService/QueryEngineV201101")]
    public partial class TemplateMetaData : object, System.ComponentModel.INotifyPropertyChanged {
        
        private SearchCriteria searchCriteriaField;
        
        private TemplateProperties templatePropertiesField;
        
        private FormatInfo formatInfoField;
        
        private Expression expressionField;
        
        private StatisticalFormula statisticalFormulaField;
        
        [System.Xml.Serialization.XmlElementAttribute(Order=0)]
        public SearchCriteria SearchCriteria {
            get {
                return this.searchCriteriaField;
            }
            set {
                this.searchCriteriaField = value;
                this.RaisePropertyChanged("SearchCriteria");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=1)]
        public TemplateProperties TemplateProperties {
            get {
                return this.templatePropertiesField;
            }
            set {
                this.templatePropertiesField = value;
                this.RaisePropertyChanged("TemplateProperties");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=2)]
        public FormatInfo FormatInfo {
            get {
                return this.formatInfoField;
            }
            set {
                this.formatInfoField = value;
                this.RaisePropertyChanged("FormatInfo");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=3)]
        public Expression Expression {
            get {
                return this.expressionField;
            }
            set {
                this.expressionField = value;
                this.RaisePropertyChanged("Expression");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=4)]
        public StatisticalFormula StatisticalFormula {
            get {
                return this.statisticalFormulaField;
            }
            set {
                this.statisticalFormulaField = value;
                this.RaisePropertyChanged("StatisticalFormula");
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
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.2612.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://services.agresso.com/QueryEngineService/QueryEngineV201101")]
    public partial class SearchCriteria : object, System.ComponentModel.INotifyPropertyChanged {
        
        private int returnCodeField;
        
        private string statusField;
        
        private SearchCriteriaProperties[] searchCriteriaPropertiesListField;
        
        [System.Xml.Serialization.XmlElementAttribute(Order=0)]
        public int ReturnCode {
            get {
                return this.returnCodeField;
            }
            set {
                this.returnCodeField = value;
                this.RaisePropertyChanged("ReturnCode");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=1)]
        public string Status {
            get {
                return this.statusField;
            }
            set {
                this.statusField = value;
                this.RaisePropertyChanged("Status");
            }
        }
        
        [System.Xml.Serialization.XmlArrayAttribute(Order=2)]
        public SearchCriteriaProperties[] SearchCriteriaPropertiesList {
            get {
                return this.searchCriteriaPropertiesListField;
            }
            set {
                this.searchCriteriaPropertiesListField = value;
                this.RaisePropertyChanged("SearchCriteriaPropertiesList");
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
    
    // The types below were missing from this reference. They are written from what IntegrationHelper
    // reads and sets, since no service description is at hand; TemplateProperties, FormatInfo,
    // Expression and StatisticalFormula are only named by the interface, so they have no members.
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.2612.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://services.agresso.com/QueryEngineService/QueryEngineV201101")]
    public partial class SearchCriteriaProperties : object, System.ComponentModel.INotifyPropertyChanged {
        
        private string columnNameField;
        
        private string restrictionTypeField;
        
        private string fromValueField;
        
        private string toValueField;
        
        [System.Xml.Serialization.XmlElementAttribute(Order=0)]
        public string ColumnName {
            get {
                return this.columnNameField;
            }
            set {
                this.columnNameField = value;
                this.RaisePropertyChanged("ColumnName");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=1)]
        public string RestrictionType {
            get {
                return this.restrictionTypeField;
            }
            set {
                this.restrictionTypeField = value;
                this.RaisePropertyChanged("RestrictionType");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=2)]
        public string FromValue {
            get {
                return this.fromValueField;
            }
            set {
                this.fromValueField = value;
                this.RaisePropertyChanged("FromValue");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=3)]
        public string ToValue {
            get {
                return this.toValueField;
            }
            set {
                this.toValueField = value;
                this.RaisePropertyChanged("ToValue");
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
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.2612.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://services.agresso.com/QueryEngineService/QueryEngineV201101")]
    public partial class TemplateProperties : object {
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.2612.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://services.agresso.com/QueryEngineService/QueryEngineV201101")]
    public partial class FormatInfo : object {
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.2612.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://services.agresso.com/QueryEngineService/QueryEngineV201101")]
    public partial class Expression : object {
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.2612.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://services.agresso.com/QueryEngineService/QueryEngineV201101")]
    public partial class StatisticalFormula : object {
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.2612.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://services.agresso.com/QueryEngineService/QueryEngineV201101")]
    public partial class InputForTemplateResult : object, System.ComponentModel.INotifyPropertyChanged {
        
        private long templateIdField;
        
        private TemplateResultOptions templateResultOptionsField;
        
        private SearchCriteriaProperties[] searchCriteriaPropertiesListField;
        
        [System.Xml.Serialization.XmlElementAttribute(Order=0)]
        public long TemplateId {
            get {
                return this.templateIdField;
            }
            set {
                this.templateIdField = value;
                this.RaisePropertyChanged("TemplateId");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=1)]
        public TemplateResultOptions TemplateResultOptions {
            get {
                return this.templateResultOptionsField;
            }
            set {
                this.templateResultOptionsField = value;
                this.RaisePropertyChanged("TemplateResultOptions");
            }
        }
        
        [System.Xml.Serialization.XmlArrayAttribute(Order=2)]
        public SearchCriteriaProperties[] SearchCriteriaPropertiesList {
            get {
                return this.searchCriteriaPropertiesListField;
            }
            set {
                this.searchCriteriaPropertiesListField = value;
                this.RaisePropertyChanged("SearchCriteriaPropertiesList");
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
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.2612.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://services.agresso.com/QueryEngineService/QueryEngineV201101")]
    public partial class TemplateResultOptions : object, System.ComponentModel.INotifyPropertyChanged {
        
        private bool removeHiddenColumnsField;
        
        [System.Xml.Serialization.XmlElementAttribute(Order=0)]
        public bool RemoveHiddenColumns {
            get {
                return this.removeHiddenColumnsField;
            }
            set {
                this.removeHiddenColumnsField = value;
                this.RaisePropertyChanged("RemoveHiddenColumns");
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
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.2612.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://services.agresso.com/QueryEngineService/QueryEngineV201101")]
    public partial class TemplateResultAsXML : object, System.ComponentModel.INotifyPropertyChanged {
        
        private string templateResultField;
        
        [System.Xml.Serialization.XmlElementAttribute(Order=0)]
        public string TemplateResult {
            get {
                return this.templateResultField;
            }
            set {
                this.templateResultField = value;
                this.RaisePropertyChanged("TemplateResult");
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
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.2612.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://services.agresso.com/QueryEngineService/QueryEngineV201101")]
    public partial class TemplateResultAsDataSet : object, System.ComponentModel.INotifyPropertyChanged {
        
        private System.Data.DataSet templateResultField;
        
        [System.Xml.Serialization.XmlElementAttribute(Order=0)]
        public System.Data.DataSet TemplateResult {
            get {
                return this.templateResultField;
            }
            set {
                this.templateResultField = value;
                this.RaisePropertyChanged("TemplateResult");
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
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.2612.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://services.agresso.com/QueryEngineService/QueryEngineV201101")]
    public partial class TemplateList : object, System.ComponentModel.INotifyPropertyChanged {
        
        private TemplateHeader[] templateHeaderListField;
        
        [System.Xml.Serialization.XmlArrayAttribute(Order=0)]
        public TemplateHeader[] TemplateHeaderList {
            get {
                return this.templateHeaderListField;
            }
            set {
                this.templateHeaderListField = value;
                this.RaisePropertyChanged("TemplateHeaderList");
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
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.2612.0")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://services.agresso.com/QueryEngineService/QueryEngineV201101")]
    public partial class TemplateHeader : object, System.ComponentModel.INotifyPropertyChanged {
        
        private long templateIdField;
        
        private string nameField;
        
        [System.Xml.Serialization.XmlElementAttribute(Order=0)]
        public long TemplateId {
            get {
                return this.templateIdField;
            }
            set {
                this.templateIdField = value;
                this.RaisePropertyChanged("TemplateId");
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute(Order=1)]
        public string Name {
            get {
                return this.nameField;
            }
            set {
                this.nameField = value;
                this.RaisePropertyChanged("Name");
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
