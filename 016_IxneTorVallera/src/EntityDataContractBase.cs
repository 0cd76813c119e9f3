namespace IxneTor.Vallera {
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.Runtime.Serialization.DataContractAttribute(Name="EntityDataContractBase", Namespace="http://incit.vallera.eu/data/")]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(EntityDataContractBaseOfAssignmentRealEstateObjectEntity))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(AssignmentDataContractBaseOfAssignmentRealEstateObjectEntity))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(EntityDataContractBaseOfLogEntity))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(LogDataContract))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(AssignmentRealEstateObjectDataContractBaseOfAssignmentRealEstateObjectEntity))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(EntityDataContractBaseOfAdministrativeUnitEntity))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(RealEstateObjectDateDataContractBaseOfAdministrativeUnitEntity))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(EntityDataContractBaseOfQuantityEntity))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(QuantityDataContract))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(EntityDataContractBaseOfTypeTextEntity))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(TypeText))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(EntityDataContractBaseOfTypeTextDefinitionEntity))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(TypeTextDefinition))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(AdministrativeUnitDataContractBase))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(AdministrativeUnit))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(EntityDataContractBaseOfBuildingEntity))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(RealEstateObjectDateDataContractBaseOfBuildingEntity))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(BuildingBase))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(Building))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(EntityDataContractBaseOfRealEstateEntity))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(RealEstateObjectDateDataContractBaseOfRealEstateEntity))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(RentableRealEstateObjectDataContractBaseOfRealEstateEntity))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(RealEstateDataContractBase))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(RealEstate))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(Assignment))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(EntityDataContractBaseOfDocumentEntity))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(Document))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(EntityDataContractBaseOfAssignmentRowEntity))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(AssignmentRowDataContract))]
    public class EntityDataContractBase : object, System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged {
        
        [System.NonSerializedAttribute()]
        private System.Runtime.Serialization.ExtensionDataObject extensionDataField;
        
        [global::System.ComponentModel.BrowsableAttribute(false)]
        public System.Runtime.Serialization.ExtensionDataObject ExtensionData {
            get {
                return this.extensionDataField;
            }
            set {
                this.extensionDataField = value;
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
