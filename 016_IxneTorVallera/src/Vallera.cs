namespace IxneTor.Vallera {
    using System.Runtime.Serialization;
    
    
    /// <summary>
    /// Class that defines the details of a general text type.
    /// </summary>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.SerializableAttribute()]
    [System.Runtime.Serialization.DataContractAttribute(Name="EntityDataContractBaseOfTypeTextDefinitionEntity", Namespace="http://evvelix.vallera.eu/data/")]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(TypeTextDefinition))]
    public class EntityDataContractBaseOfTypeTextDefinitionEntity : EntityDataContractBase {
        
        [System.Runtime.Serialization.OptionalField()]
        private string collectionTypeNameField;
        
        [System.Runtime.Serialization.OptionalField()]
        private bool wouldReinitializeOnDeserializationField;
        
        [System.Runtime.Serialization.OptionalField()]
        private string IdField;
        
        [System.Runtime.Serialization.OptionalField()]
        private string id1Field;
        
        [System.Runtime.Serialization.OptionalField()]
        private System.Collections.Generic.Dictionary<string, object> OriginalValuesField;
        
        [System.Runtime.Serialization.OptionalField()]
        private System.Collections.Generic.Dictionary<string, object> ValuesField;
        
        /// <summary>
        /// Gets or sets the subtype which collectionTypeName refers to.This is to support LTS polymorphism
        /// </summary>
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string collectionTypeName {
            get {
                return this.collectionTypeNameField;
            }
            set {
                if ((object.ReferenceEquals(this.collectionTypeNameField, value) != true)) {
                    this.collectionTypeNameField = value;
                    this.RaisePropertyChanged("collectionTypeName");
                }
            }
        }
        
        /// <summary>
        /// Gets or sets whether this object would cause reinitialization on deserialization on client
        /// (Because the type does not exist on client)
        /// </summary>
        [System.Runtime.Serialization.DataMemberAttribute()]
        public bool wouldReinitializeOnDeserialization {
            get {
                return this.wouldReinitializeOnDeserializationField;
            }
            set {
                if ((this.wouldReinitializeOnDeserializationField.Equals(value) != true)) {
                    this.wouldReinitializeOnDeserializationField = value;
                    this.RaisePropertyChanged("wouldReinitializeOnDeserialization");
                }
            }
        }
        
        /// <summary>
        /// Gets or sets the Id property
        /// </summary>
        [System.Runtime.Serialization.DataMemberAttribute(Order=2)]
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
        
        /// <summary>
        /// Gets or sets the id property
        /// </summary>
        [System.Runtime.Serialization.DataMemberAttribute(Name="id", Order=3)]
        public string id1 {
            get {
                return this.id1Field;
            }
            set {
                if ((object.ReferenceEquals(this.id1Field, value) != true)) {
                    this.id1Field = value;
                    this.RaisePropertyChanged("id1");
                }
            }
        }
        
        /// <summary>
        /// Gets or sets the OriginalValues property
        /// </summary>
        [System.Runtime.Serialization.DataMemberAttribute(Order=4)]
        public System.Collections.Generic.Dictionary<string, object> OriginalValues {
            get {
                return this.OriginalValuesField;
            }
            set {
                if ((object.ReferenceEquals(this.OriginalValuesField, value) != true)) {
                    this.OriginalValuesField = value;
                    this.RaisePropertyChanged("OriginalValues");
                }
            }
        }
        
        /// <summary>
        /// Gets or sets the Values property
        /// </summary>
        [System.Runtime.Serialization.DataMemberAttribute(Order=5)]
        public System.Collections.Generic.Dictionary<string, object> Values {
            get {
                return this.ValuesField;
            }
            set {
                if ((object.ReferenceEquals(this.ValuesField, value) != true)) {
                    this.ValuesField = value;
                    this.RaisePropertyChanged("Values");
                }
            }
        }
    }
    
    /// <summary>
    /// Class that defines the details of a general text type.
    /// </summary>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.SerializableAttribute()]
    [System.Runtime.Serialization.DataContractAttribute(Name="TypeTextDefinition", Namespace="http://evvelix.vallera.eu/data/")]
    public class TypeTextDefinition : EntityDataContractBaseOfTypeTextDefinitionEntity {
        
        private string CaptionField;
        
        [System.Runtime.Serialization.OptionalField()]
        private byte MaximumTextLengthField;
        
        /// <summary>
        /// Gets or sets the unique caption for the list id
        /// </summary>
        [System.Runtime.Serialization.DataMemberAttribute(IsRequired=true)]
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
        
        /// <summary>
        /// Gets or sets the maximum length of the text (0 equals unlimited)
        /// </summary>
        [System.Runtime.Serialization.DataMemberAttribute()]
        public byte MaximumTextLength {
            get {
                return this.MaximumTextLengthField;
            }
            set {
                if ((this.MaximumTextLengthField.Equals(value) != true)) {
                    this.MaximumTextLengthField = value;
                    this.RaisePropertyChanged("MaximumTextLength");
                }
            }
        }
    }
    
    /// <summary>
    /// A real estate object that is used to group or consolidate a number land parcels and real estate. You can perform yearly analysis supported with the administrative unit interface. Geographical aspects like an area on the map, town district or a district are available as a source of consolidation in the search interface. It is outside Melroro to decide the actual meaning.
    /// </summary>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.SerializableAttribute()]
    [System.Runtime.Serialization.DataContractAttribute(Name="AdministrativeUnitDataContractBase", Namespace="http://evvelix.vallera.eu/service/")]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(AdministrativeUnit))]
    public class AdministrativeUnitDataContractBase : RealEstateObjectDateDataContractBaseOfAdministrativeUnitEntity {
        
        [System.Runtime.Serialization.OptionalField()]
        private string AdministrativeUnitTypeCodeField;
        
        [System.Runtime.Serialization.OptionalField()]
        private string AreaField;
        
        [System.Runtime.Serialization.OptionalField()]
        private string DistrictField;
        
        [System.Runtime.Serialization.OptionalField()]
        private string IntendantCodeField;
        
        [System.Runtime.Serialization.OptionalField()]
        private RealEstateOwnerType OwnerTypeField;
        
        [System.Runtime.Serialization.OptionalField()]
        private string TownDistrictField;
        
        /// <summary>
        /// Gets or sets the uniqe code of the type
        /// </summary>
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string AdministrativeUnitTypeCode {
            get {
                return this.AdministrativeUnitTypeCodeField;
            }
            set {
                if ((object.ReferenceEquals(this.AdministrativeUnitTypeCodeField, value) != true)) {
                    this.AdministrativeUnitTypeCodeField = value;
                    this.RaisePropertyChanged("AdministrativeUnitTypeCode");
                }
            }
        }
        
        /// <summary>
        /// Gets or sets the geographical area
        /// </summary>
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string Area {
            get {
                return this.AreaField;
            }
            set {
                if ((object.ReferenceEquals(this.AreaField, value) != true)) {
                    this.AreaField = value;
                    this.RaisePropertyChanged("Area");
                }
            }
        }
        
        /// <summary>
        /// Gets or sets the district
        /// </summary>
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string District {
            get {
                return this.DistrictField;
            }
            set {
                if ((object.ReferenceEquals(this.DistrictField, value) != true)) {
                    this.DistrictField = value;
                    this.RaisePropertyChanged("District");
                }
            }
        }
        
        /// <summary>
        /// Gets or sets the unique code of the manager
        /// </summary>
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string IntendantCode {
            get {
                return this.IntendantCodeField;
            }
            set {
                if ((object.ReferenceEquals(this.IntendantCodeField, value) != true)) {
                    this.IntendantCodeField = value;
                    this.RaisePropertyChanged("IntendantCode");
                }
            }
        }
        
        /// <summary>
        /// Gets or sets the enum that defines the owner type
        /// </summary>
        [System.Runtime.Serialization.DataMemberAttribute()]
        public RealEstateOwnerType OwnerType {
            get {
                return this.OwnerTypeField;
            }
            set {
                if ((this.OwnerTypeField.Equals(value) != true)) {
                    this.OwnerTypeField = value;
                    this.RaisePropertyChanged("OwnerType");
                }
            }
        }
        
        /// <summary>
        /// Gets or sets the town district
        /// </summary>
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string TownDistrict {
            get {
                return this.TownDistrictField;
            }
            set {
                if ((object.ReferenceEquals(this.TownDistrictField, value) != true)) {
                    this.TownDistrictField = value;
                    this.RaisePropertyChanged("TownDistrict");
                }
            }
        }
    }
    
    /// <summary>
    /// A real estate object that is used to group or consolidate a number land parcels and real estate. You can perform yearly analysis supported with the administrative unit interface. Geographical aspects like an area on the map, town district or a district are available as a source of consolidation in the search interface. It is outside Melroro to decide the actual meaning.
    /// </summary>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.SerializableAttribute()]
    [System.Runtime.Serialization.DataContractAttribute(Name="AdministrativeUnit", Namespace="http://evvelix.vallera.eu/data/")]
    public class AdministrativeUnit : AdministrativeUnitDataContractBase {
        
        [System.Runtime.Serialization.OptionalField()]
        private string CompanyIdField;
        
        /// <summary>
        /// Gets or sets the guid of the company
        /// </summary>
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string CompanyId {
            get {
                return this.CompanyIdField;
            }
            set {
                if ((object.ReferenceEquals(this.CompanyIdField, value) != true)) {
                    this.CompanyIdField = value;
                    this.RaisePropertyChanged("CompanyId");
                }
            }
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.SerializableAttribute()]
    [System.Runtime.Serialization.DataContractAttribute(Name="EntityDataContractBaseOfBuildingEntity", Namespace="http://evvelix.vallera.eu/data/")]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(RealEstateObjectDateDataContractBaseOfBuildingEntity))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(BuildingBase))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(Building))]
    public class EntityDataContractBaseOfBuildingEntity : EntityDataContractBase {
        
        [System.Runtime.Serialization.OptionalField()]
        private string collectionTypeNameField;
        
        [System.Runtime.Serialization.OptionalField()]
        private bool wouldReinitializeOnDeserializationField;
        
        [System.Runtime.Serialization.OptionalField()]
        private string IdField;
        
        [System.Runtime.Serialization.OptionalField()]
        private string id1Field;
        
        [System.Runtime.Serialization.OptionalField()]
        private System.Collections.Generic.Dictionary<string, object> OriginalValuesField;
        
        [System.Runtime.Serialization.OptionalField()]
        private System.Collections.Generic.Dictionary<string, object> ValuesField;
        
        /// <summary>
        /// Gets or sets the subtype which collectionTypeName refers to.This is to support LTS polymorphism
        /// </summary>
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string collectionTypeName {
            get {
                return this.collectionTypeNameField;
            }
            set {
                if ((object.ReferenceEquals(this.collectionTypeNameField, value) != true)) {
                    this.collectionTypeNameField = value;
                    this.RaisePropertyChanged("collectionTypeName");
                }
            }
        }
        
        /// <summary>
        /// Gets or sets whether this object would cause reinitialization on deserialization on client
        /// (Because the type does not exist on client)
        /// </summary>
        [System.Runtime.Serialization.DataMemberAttribute()]
        public bool wouldReinitializeOnDeserialization {
            get {
                return this.wouldReinitializeOnDeserializationField;
            }
            set {
                if ((this.wouldReinitializeOnDeserializationField.Equals(value) != true)) {
                    this.wouldReinitializeOnDeserializationField = value;
                    this.RaisePropertyChanged("wouldReinitializeOnDeserialization");
                }
            }
        }
        
        /// <summary>
        /// Gets or sets the Id property
        /// </summary>
        [System.Runtime.Serialization.DataMemberAttribute(Order=2)]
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
        
        /// <summary>
        /// Gets or sets the id property
        /// </summary>
        [System.Runtime.Serialization.DataMemberAttribute(Name="id", Order=3)]
        public string id1 {
            get {
                return this.id1Field;
            }
            set {
                if ((object.ReferenceEquals(this.id1Field, value) != true)) {
                    this.id1Field = value;
                    this.RaisePropertyChanged("id1");
                }
            }
        }
        
        /// <summary>
        /// Gets or sets the OriginalValues property
        /// </summary>
        [System.Runtime.Serialization.DataMemberAttribute(Order=4)]
        public System.Collections.Generic.Dictionary<string, object> OriginalValues {
            get {
                return this.OriginalValuesField;
            }
            set {
                if ((object.ReferenceEquals(this.OriginalValuesField, value) != true)) {
                    this.OriginalValuesField = value;
                    this.RaisePropertyChanged("OriginalValues");
                }
            }
        }
        
        /// <summary>
        /// Gets or sets the Values property
        /// </summary>
        [System.Runtime.Serialization.DataMemberAttribute(Order=5)]
        public System.Collections.Generic.Dictionary<string, object> Values {
            get {
                return this.ValuesField;
            }
            set {
                if ((object.ReferenceEquals(this.ValuesField, value) != true)) {
                    this.ValuesField = value;
                    this.RaisePropertyChanged("Values");
                }
            }
        }
    }
    
    /// <summary>
    /// The caption and code properties define a subset search of the basic object type. Code is the unique identification of the user for the real estate and Keycmobj is used for the actual linking.
    /// </summary>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.SerializableAttribute()]
    [System.Runtime.Serialization.DataContractAttribute(Name="RealEstateObjectDateDataContractBaseOfBuildingEntity", Namespace="http://evvelix.vallera.eu/service/")]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(BuildingBase))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(Building))]
    public class RealEstateObjectDateDataContractBaseOfBuildingEntity : EntityDataContractBaseOfBuildingEntity {
        
        [System.Runtime.Serialization.OptionalField()]
        private string CaptionField;
        
        private string CodeField;
        
        [System.Runtime.Serialization.OptionalField()]
        private System.DateTime FromDateField;
        
        private string KeycmobjField;
        
        [System.Runtime.Serialization.OptionalField()]
        private string ObjectLocationTextField;
        
        private ObjectType ObjectTypeField;
        
        [System.Runtime.Serialization.OptionalField()]
        private QuantityDataContract[] QuantitiesField;
        
        [System.Runtime.Serialization.OptionalField()]
        private TypeText[] TextsField;
        
        [System.Runtime.Serialization.OptionalField()]
        private System.DateTime ToDateField;
        
        [System.Runtime.Serialization.OptionalField()]
        private System.Guid UniqueIDIdField;
        
        [System.Runtime.Serialization.OptionalField()]
        private string UniqueIdAliasField;
        
        /// <summary>
        /// Gets or sets the text caption flat for display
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
        
        /// <summary>
        /// Gets or sets the object identification code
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
        /// Gets or sets the entity time span property
        /// </summary>
        [System.Runtime.Serialization.DataMemberAttribute()]
        public System.DateTime FromDate {
            get {
                return this.FromDateField;
            }
            set {
                if ((this.FromDateField.Equals(value) != true)) {
                    this.FromDateField = value;
                    this.RaisePropertyChanged("FromDate");
                }
            }
        }
        
        /// <summary>
        /// Gets or sets the key field generated for usage outside technical initialization.
        /// </summary>
        [System.Runtime.Serialization.DataMemberAttribute(IsRequired=true)]
        public string Keycmobj {
            get {
                return this.KeycmobjField;
            }
            set {
                if ((object.ReferenceEquals(this.KeycmobjField, value) != true)) {
                    this.KeycmobjField = value;
                    this.RaisePropertyChanged("Keycmobj");
                }
            }
        }
        
        /// <summary>
        /// Gets or sets the object location in text form like address, word description or coordinates
        /// If coordinates, they are in mercator 3857 EPSG
        /// </summary>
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
        
        /// <summary>
        /// Gets or sets the object type of type enum
        /// </summary>
        [System.Runtime.Serialization.DataMemberAttribute(IsRequired=true)]
        public ObjectType ObjectType {
            get {
                return this.ObjectTypeField;
            }
            set {
                if ((this.ObjectTypeField.Equals(value) != true)) {
                    this.ObjectTypeField = value;
                    this.RaisePropertyChanged("ObjectType");
                }
            }
        }
        
        /// <summary>
        /// Gets or sets the quantities used for stybase group measuring the entity
        /// </summary>
        [System.Runtime.Serialization.DataMemberAttribute()]
        public QuantityDataContract[] Quantities {
            get {
                return this.QuantitiesField;
            }
            set {
                if ((object.ReferenceEquals(this.QuantitiesField, value) != true)) {
                    this.QuantitiesField = value;
                    this.RaisePropertyChanged("Quantities");
                }
            }
        }
        
        /// <summary>
        /// Gets or sets the list of texts that can be used for standard search
        /// </summary>
        [System.Runtime.Serialization.DataMemberAttribute()]
        public TypeText[] Texts {
            get {
                return this.TextsField;
            }
            set {
                if ((object.ReferenceEquals(this.TextsField, value) != true)) {
                    this.TextsField = value;
                    this.RaisePropertyChanged("Texts");
                }
            }
        }
        
        /// <summary>
        /// Gets or sets the datetime where active state should be interrupted. The interruption/History could be yearly based. Empty or default value equals now/infinity
        /// </summary>
        [System.Runtime.Serialization.DataMemberAttribute()]
        public System.DateTime ToDate {
            get {
                return this.ToDateField;
            }
            set {
                if ((this.ToDateField.Equals(value) != true)) {
                    this.ToDateField = value;
                    this.RaisePropertyChanged("ToDate");
                }
            }
        }
        
        /// <summary>
        /// Gets or sets the the MelroroID that is used as the persistent connection
        /// </summary>
        [System.Runtime.Serialization.DataMemberAttribute()]
        public System.Guid UniqueIDId {
            get {
                return this.UniqueIDIdField;
            }
            set {
                if ((this.UniqueIDIdField.Equals(value) != true)) {
                    this.UniqueIDIdField = value;
                    this.RaisePropertyChanged("UniqueIDId");
                }
            }
        }
        
        /// <summary>
        /// Gets or sets an irregular code that correlates to the unique code used.
        /// </summary>
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string UniqueIdAlias {
            get {
                return this.UniqueIdAliasField;
            }
            set {
                if ((object.ReferenceEquals(this.UniqueIdAliasField, value) != true)) {
                    this.UniqueIdAliasField = value;
                    this.RaisePropertyChanged("UniqueIdAlias");
                }
            }
        }
    }
    
    /// <summary>
    /// A building which contains a floor or several floors. Generated in the stybase layer with the buildingpart entity(engelsk: buildingpart)
    /// </summary>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.SerializableAttribute()]
    [System.Runtime.Serialization.DataContractAttribute(Name="BuildingBase", Namespace="http://evvelix.vallera.eu/data/")]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(Building))]
    public class BuildingBase : RealEstateObjectDateDataContractBaseOfBuildingEntity {
        
        [System.Runtime.Serialization.OptionalField()]
        private string BuildingClassificationCaptionField;
        
        [System.Runtime.Serialization.OptionalField()]
        private decimal BuildingClassificationPercentageOfMaximumRentalField;
        
        [System.Runtime.Serialization.OptionalField()]
        private string BuildingNumberOfficialField;
        
        [System.Runtime.Serialization.OptionalField()]
        private string BuildingTypeCaptionField;
        
        [System.Runtime.Serialization.OptionalField()]
        private string BuildingTypeCodeField;
        
        [System.Runtime.Serialization.OptionalField()]
        private System.Nullable<short> BuildingYearField;
        
        [System.Runtime.Serialization.OptionalField()]
        private string EnergyClassificationField;
        
        [System.Runtime.Serialization.OptionalField()]
        private string FreeTable1CaptionField;
        
        [System.Runtime.Serialization.OptionalField()]
        private string FreeTable1CodeField;
        
        [System.Runtime.Serialization.OptionalField()]
        private string FreeTable2CaptionField;
        
        [System.Runtime.Serialization.OptionalField()]
        private string FreeTable2CodeField;
        
        [System.Runtime.Serialization.OptionalField()]
        private string FreeTable3CaptionField;
        
        [System.Runtime.Serialization.OptionalField()]
        private string FreeTable3CodeField;
        
        [System.Runtime.Serialization.OptionalField()]
        private string HeatingField;
        
        [System.Runtime.Serialization.OptionalField()]
        private System.Nullable<short> RebuildingYearField;
        
        /// <summary>
        /// Gets or sets the main class of the building like residential, office, warehouse, retail
        /// </summary>
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string BuildingClassificationCaption {
            get {
                return this.BuildingClassificationCaptionField;
            }
            set {
                if ((object.ReferenceEquals(this.BuildingClassificationCaptionField, value) != true)) {
                    this.BuildingClassificationCaptionField = value;
                    this.RaisePropertyChanged("BuildingClassificationCaption");
                }
            }
        }
        
        /// <summary>
        /// Gets or sets the percentage that represents the val
        /// </summary>
        [System.Runtime.Serialization.DataMemberAttribute()]
        public decimal BuildingClassificationPercentageOfMaximumRental {
            get {
                return this.BuildingClassificationPercentageOfMaximumRentalField;
            }
            set {
                if ((this.BuildingClassificationPercentageOfMaximumRentalField.Equals(value) != true)) {
                    this.BuildingClassificationPercentageOfMaximumRentalField = value;
                    this.RaisePropertyChanged("BuildingClassificationPercentageOfMaximumRental");
                }
            }
        }
        
        /// <summary>
        /// Gets or sets the official identification code
        /// </summary>
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string BuildingNumberOfficial {
            get {
                return this.BuildingNumberOfficialField;
            }
            set {
                if ((object.ReferenceEquals(this.BuildingNumberOfficialField, value) != true)) {
                    this.BuildingNumberOfficialField = value;
                    this.RaisePropertyChanged("BuildingNumberOfficial");
                }
            }
        }
        
        /// <summary>
        /// Gets or sets the types typename like office building, horse stable, greenhouse
        /// </summary>
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string BuildingTypeCaption {
            get {
                return this.BuildingTypeCaptionField;
            }
            set {
                if ((object.ReferenceEquals(this.BuildingTypeCaptionField, value) != true)) {
                    this.BuildingTypeCaptionField = value;
                    this.RaisePropertyChanged("BuildingTypeCaption");
                }
            }
        }
        
        /// <summary>
        /// Gets or sets the type of the building
        /// </summary>
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string BuildingTypeCode {
            get {
                return this.BuildingTypeCodeField;
            }
            set {
                if ((object.ReferenceEquals(this.BuildingTypeCodeField, value) != true)) {
                    this.BuildingTypeCodeField = value;
                    this.RaisePropertyChanged("BuildingTypeCode");
                }
            }
        }
        
        /// <summary>
        /// Gets or sets teh original construction year
        /// </summary>
        [System.Runtime.Serialization.DataMemberAttribute()]
        public System.Nullable<short> BuildingYear {
            get {
                return this.BuildingYearField;
            }
            set {
                if ((this.BuildingYearField.Equals(value) != true)) {
                    this.BuildingYearField = value;
                    this.RaisePropertyChanged("BuildingYear");
                }
            }
        }
        
        /// <summary>
        /// Gets or sets the caption flat of energy classification
        /// </summary>
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string EnergyClassification {
            get {
                return this.EnergyClassificationField;
            }
            set {
                if ((object.ReferenceEquals(this.EnergyClassificationField, value) != true)) {
                    this.EnergyClassificationField = value;
                    this.RaisePropertyChanged("EnergyClassification");
                }
            }
        }
        
        /// <summary>
        /// Gets or sets the caption flat for free table 1. This property will point to reference data and is used at classification
        /// </summary>
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string FreeTable1Caption {
            get {
                return this.FreeTable1CaptionField;
            }
            set {
                if ((object.ReferenceEquals(this.FreeTable1CaptionField, value) != true)) {
                    this.FreeTable1CaptionField = value;
                    this.RaisePropertyChanged("FreeTable1Caption");
                }
            }
        }
        
        /// <summary>
        /// Gets or sets the unique code for free table 1
        /// </summary>
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string FreeTable1Code {
            get {
                return this.FreeTable1CodeField;
            }
            set {
                if ((object.ReferenceEquals(this.FreeTable1CodeField, value) != true)) {
                    this.FreeTable1CodeField = value;
                    this.RaisePropertyChanged("FreeTable1Code");
                }
            }
        }
        
        /// <summary>
        /// Gets or sets the caption flat of free table 2. This property will point to reference data and is used at classification
        /// </summary>
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string FreeTable2Caption {
            get {
                return this.FreeTable2CaptionField;
            }
            set {
                if ((object.ReferenceEquals(this.FreeTable2CaptionField, value) != true)) {
                    this.FreeTable2CaptionField = value;
                    this.RaisePropertyChanged("FreeTable2Caption");
                }
            }
        }
        
        /// <summary>
        /// Gets or sets the unique code for free table 2. This property will point to reference data and is used at classification
        /// </summary>
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string FreeTable2Code {
            get {
                return this.FreeTable2CodeField;
            }
            set {
                if ((object.ReferenceEquals(this.FreeTable2CodeField, value) != true)) {
                    this.FreeTable2CodeField = value;
                    this.RaisePropertyChanged("FreeTable2Code");
                }
            }
        }
        
        /// <summary>
        /// Gets or sets the caption flat for free table 3. This property will point to reference data and is used at classification
        /// </summary>
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string FreeTable3Caption {
            get {
                return this.FreeTable3CaptionField;
            }
            set {
                if ((object.ReferenceEquals(this.FreeTable3CaptionField, value) != true)) {
                    this.FreeTable3CaptionField = value;
                    this.RaisePropertyChanged("FreeTable3Caption");
                }
            }
        }
        
        /// <summary>
        /// Gets or sets the unique code for free table 3
        /// </summary>
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string FreeTable3Code {
            get {
                return this.FreeTable3CodeField;
            }
            set {
                if ((object.ReferenceEquals(this.FreeTable3CodeField, value) != true)) {
                    this.FreeTable3CodeField = value;
                    this.RaisePropertyChanged("FreeTable3Code");
                }
            }
        }
        
        /// <summary>
        /// Gets or sets the type flat of the heating
        /// </summary>
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string Heating {
            get {
                return this.HeatingField;
            }
            set {
                if ((object.ReferenceEquals(this.HeatingField, value) != true)) {
                    this.HeatingField = value;
                    this.RaisePropertyChanged("Heating");
                }
            }
        }
        
        /// <summary>
        /// Gets or sets the year of rebuilding
        /// </summary>
        [System.Runtime.Serialization.DataMemberAttribute()]
        public System.Nullable<short> RebuildingYear {
            get {
                return this.RebuildingYearField;
            }
            set {
                if ((this.RebuildingYearField.Equals(value) != true)) {
                    this.RebuildingYearField = value;
                    this.RaisePropertyChanged("RebuildingYear");
                }
            }
        }
    }
    
    /// <summary>
    /// A building which contains a floor or several floors. Generated in the stybase layer with the buildingpart entity(engelsk: buildingpart)
    /// </summary>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.SerializableAttribute()]
    [System.Runtime.Serialization.DataContractAttribute(Name="Building", Namespace="http://evvelix.vallera.eu/data/")]
    public class Building : BuildingBase {
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.SerializableAttribute()]
    [System.Runtime.Serialization.DataContractAttribute(Name="EntityDataContractBaseOfRealEstateEntity", Namespace="http://evvelix.vallera.eu/data/")]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(RealEstateObjectDateDataContractBaseOfRealEstateEntity))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(RentableRealEstateObjectDataContractBaseOfRealEstateEntity))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(RealEstateDataContractBase))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(RealEstate))]
    public class EntityDataContractBaseOfRealEstateEntity : EntityDataContractBase {
        
        [System.Runtime.Serialization.OptionalField()]
        private string collectionTypeNameField;
        
        [System.Runtime.Serialization.OptionalField()]
        private bool wouldReinitializeOnDeserializationField;
        
        [System.Runtime.Serialization.OptionalField()]
        private string IdField;
        
        [System.Runtime.Serialization.OptionalField()]
        private string id1Field;
        
        [System.Runtime.Serialization.OptionalField()]
        private System.Collections.Generic.Dictionary<string, object> OriginalValuesField;
        
        [System.Runtime.Serialization.OptionalField()]
        private System.Collections.Generic.Dictionary<string, object> ValuesField;
        
        /// <summary>
        /// Gets or sets the subtype which collectionTypeName refers to.This is to support LTS polymorphism
        /// </summary>
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string collectionTypeName {
            get {
                return this.collectionTypeNameField;
            }
            set {
                if ((object.ReferenceEquals(this.collectionTypeNameField, value) != true)) {
                    this.collectionTypeNameField = value;
                    this.RaisePropertyChanged("collectionTypeName");
                }
            }
        }
        
        /// <summary>
        /// Gets or sets whether this object would cause reinitialization on deserialization on client
        /// (Because the type does not exist on client)
        /// </summary>
        [System.Runtime.Serialization.DataMemberAttribute()]
        public bool wouldReinitializeOnDeserialization {
            get {
                return this.wouldReinitializeOnDeserializationField;
            }
            set {
                if ((this.wouldReinitializeOnDeserializationField.Equals(value) != true)) {
                    this.wouldReinitializeOnDeserializationField = value;
                    this.RaisePropertyChanged("wouldReinitializeOnDeserialization");
                }
            }
        }
        
        /// <summary>
        /// Gets or sets the Id property
        /// </summary>
        [System.Runtime.Serialization.DataMemberAttribute(Order=2)]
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
        
        /// <summary>
        /// Gets or sets the id property
        /// </summary>
        [System.Runtime.Serialization.DataMemberAttribute(Name="id", Order=3)]
        public string id1 {
            get {
                return this.id1Field;
            }
            set {
                if ((object.ReferenceEquals(this.id1Field, value) != true)) {
                    this.id1Field = value;
                    this.RaisePropertyChanged("id1");
                }
            }
        }
        
        /// <summary>
        /// Gets or sets the OriginalValues property
        /// </summary>
        [System.Runtime.Serialization.DataMemberAttribute(Order=4)]
        public System.Collections.Generic.Dictionary<string, object> OriginalValues {
            get {
                return this.OriginalValuesField;
            }
            set {
                if ((object.ReferenceEquals(this.OriginalValuesField, value) != true)) {
                    this.OriginalValuesField = value;
                    this.RaisePropertyChanged("OriginalValues");
                }
            }
        }
        
        /// <summary>
        /// Gets or sets the Values property
        /// </summary>
        [System.Runtime.Serialization.DataMemberAttribute(Order=5)]
        public System.Collections.Generic.Dictionary<string, object> Values {
            get {
                return this.ValuesField;
            }
            set {
                if ((object.ReferenceEquals(this.ValuesField, value) != true)) {
                    this.ValuesField = value;
                    this.RaisePropertyChanged("Values");
                }
            }
        }
    }
}
