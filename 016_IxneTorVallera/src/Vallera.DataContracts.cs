// The data contracts of the Vallera proxy that the generated files in this folder name but that the
// first commit lacks. Names and XML namespaces follow the types that refer to them; the members are
// the ones this part reads. Unknown members arrive in ExtensionData. The types with no base of their
// own take EntityDataContractBase, which carries no members, for ExtensionData and change events.
namespace IxneTor.Vallera {
    
    /// <summary>
    /// Root of the assignment chain; the KnownType entries let DataContractSerializer accept any of
    /// the three derived contracts wherever this base type is declared, as long as the XML names
    /// the derived type.
    /// </summary>
    [System.Runtime.Serialization.DataContractAttribute(Name="EntityDataContractBaseOfAssignmentRealEstateObjectEntity", Namespace="http://incit.vallera.eu/data/")]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(AssignmentDataContractBaseOfAssignmentRealEstateObjectEntity))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(AssignmentRealEstateObjectDataContractBaseOfAssignmentRealEstateObjectEntity))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(Assignment))]
    [System.SerializableAttribute()]
    public class EntityDataContractBaseOfAssignmentRealEstateObjectEntity : EntityDataContractBase {
    }
    
    /// <summary>
    /// Its base sits between this type and the root above; both list Assignment as known, so a
    /// member declared as either can still receive an Assignment.
    /// </summary>
    [System.Runtime.Serialization.DataContractAttribute(Name="AssignmentRealEstateObjectDataContractBaseOfAssignmentRealEstateObjectEntity", Namespace="http://incit.vallera.eu/data/")]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(Assignment))]
    [System.SerializableAttribute()]
    public class AssignmentRealEstateObjectDataContractBaseOfAssignmentRealEstateObjectEntity : AssignmentDataContractBaseOfAssignmentRealEstateObjectEntity {
    }
    
    /// <summary>
    /// The Name set here is the XML type name matched during deserialization, so renaming the class
    /// leaves the wire format unchanged while changing Name does not.
    /// </summary>
    [System.Runtime.Serialization.DataContractAttribute(Name="Assignment", Namespace="http://incit.vallera.eu/data/")]
    [System.SerializableAttribute()]
    public class Assignment : AssignmentRealEstateObjectDataContractBaseOfAssignmentRealEstateObjectEntity {
    }
    
    /// <summary>
    /// Lists AssignmentRowDataContract as known, so a member declared as this base can carry that
    /// contract.
    /// </summary>
    [System.Runtime.Serialization.DataContractAttribute(Name="EntityDataContractBaseOfAssignmentRowEntity", Namespace="http://incit.vallera.eu/data/")]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(AssignmentRowDataContract))]
    [System.SerializableAttribute()]
    public class EntityDataContractBaseOfAssignmentRowEntity : EntityDataContractBase {
    }
    
    /// <summary>
    /// Only LogDataContract is known to this base, so it is the only subtype a member of this type
    /// can receive.
    /// </summary>
    [System.Runtime.Serialization.DataContractAttribute(Name="EntityDataContractBaseOfLogEntity", Namespace="http://incit.vallera.eu/data/")]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(LogDataContract))]
    [System.SerializableAttribute()]
    public class EntityDataContractBaseOfLogEntity : EntityDataContractBase {
    }
    
    /// <summary>
    /// Deserialization matches a contract by Name and Namespace together; a payload naming the same
    /// type in another namespace is not taken for it.
    /// </summary>
    [System.Runtime.Serialization.DataContractAttribute(Name="LogDataContract", Namespace="http://incit.vallera.eu/data/")]
    [System.SerializableAttribute()]
    public class LogDataContract : EntityDataContractBaseOfLogEntity {
    }
    
    /// <summary>
    /// Document is the only subtype this base accepts.
    /// </summary>
    [System.Runtime.Serialization.DataContractAttribute(Name="EntityDataContractBaseOfDocumentEntity", Namespace="http://incit.vallera.eu/data/")]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(Document))]
    [System.SerializableAttribute()]
    public class EntityDataContractBaseOfDocumentEntity : EntityDataContractBase {
    }
    
    /// <summary>
    /// When a type has both attributes, DataContractSerializer follows DataContract and serializes
    /// only the members marked DataMember.
    /// </summary>
    [System.Runtime.Serialization.DataContractAttribute(Name="Document", Namespace="http://incit.vallera.eu/data/")]
    [System.SerializableAttribute()]
    public class Document : EntityDataContractBaseOfDocumentEntity {
        /// <summary>
        /// OptionalField lets formatters that honour Serializable read older data lacking this
        /// field without failing.
        /// </summary>
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string CaptionField;
        
        /// <summary>
        /// With no Name given, the element is named after the property; since IsRequired defaults
        /// to false, a missing element leaves the field null.
        /// </summary>
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string Caption {
            get {
                return this.CaptionField;
            }
            set {
                // Compared by reference, so assigning the same string instance raises no change
                // event, while an equal string held in another instance does.
                if ((object.ReferenceEquals(this.CaptionField, value) != true)) {
                    this.CaptionField = value;
                    // The notification goes through the base's RaisePropertyChanged with the
                    // property name as a literal, which has to match the property if it is
                    // renamed.
                    this.RaisePropertyChanged("Caption");
                }
            }
        }

        /// <summary>
        /// Optional in the same way as CaptionField.
        /// </summary>
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private byte[] FileField;
        
        /// <summary>
        /// A byte array is written as base64 text in the XML.
        /// </summary>
        [System.Runtime.Serialization.DataMemberAttribute()]
        public byte[] File {
            get {
                return this.FileField;
            }
            set {
                // Reference comparison on arrays means a new array with the same bytes still
                // counts as a change and raises the event.
                if ((object.ReferenceEquals(this.FileField, value) != true)) {
                    this.FileField = value;
                    this.RaisePropertyChanged("File");
                }
            }
        }

        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string PathField;
        
        /// <summary>
        /// Follows the same pattern as Caption: optional, named after the property, and notifying
        /// only on a new reference.
        /// </summary>
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string Path {
            get {
                return this.PathField;
            }
            set {
                if ((object.ReferenceEquals(this.PathField, value) != true)) {
                    this.PathField = value;
                    this.RaisePropertyChanged("Path");
                }
            }
        }
    }
    
    /// <summary>
    /// This family uses a different contract namespace from the assignment and document types
    /// above, so the two families cannot be told apart by type name alone.
    /// </summary>
    [System.Runtime.Serialization.DataContractAttribute(Name="EntityDataContractBaseOfAdministrativeUnitEntity", Namespace="http://evvelix.vallera.eu/data/")]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(RealEstateObjectDateDataContractBaseOfAdministrativeUnitEntity))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(AdministrativeUnitDataContractBase))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(AdministrativeUnit))]
    [System.SerializableAttribute()]
    public class EntityDataContractBaseOfAdministrativeUnitEntity : EntityDataContractBase {
    }
    
    /// <summary>
    /// Declared in a different namespace from its base; the serializer allows this because each
    /// contract is identified by its own Name and Namespace.
    /// </summary>
    [System.Runtime.Serialization.DataContractAttribute(Name="RealEstateObjectDateDataContractBaseOfAdministrativeUnitEntity", Namespace="http://evvelix.vallera.eu/service/")]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(AdministrativeUnitDataContractBase))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(AdministrativeUnit))]
    [System.SerializableAttribute()]
    public class RealEstateObjectDateDataContractBaseOfAdministrativeUnitEntity : EntityDataContractBaseOfAdministrativeUnitEntity {
    }
    
    /// <summary>
    /// Starts the chain whose leaf is RealEstate, with every step below it listed as known.
    /// </summary>
    [System.Runtime.Serialization.DataContractAttribute(Name="RealEstateObjectDateDataContractBaseOfRealEstateEntity", Namespace="http://evvelix.vallera.eu/service/")]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(RentableRealEstateObjectDataContractBaseOfRealEstateEntity))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(RealEstateDataContractBase))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(RealEstate))]
    [System.SerializableAttribute()]
    public class RealEstateObjectDateDataContractBaseOfRealEstateEntity : EntityDataContractBaseOfRealEstateEntity {
    }
    
    /// <summary>
    /// Each KnownType list names the types further down the chain, so a member typed at this level
    /// still receives the subtypes.
    /// </summary>
    [System.Runtime.Serialization.DataContractAttribute(Name="RentableRealEstateObjectDataContractBaseOfRealEstateEntity", Namespace="http://evvelix.vallera.eu/service/")]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(RealEstateDataContractBase))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(RealEstate))]
    [System.SerializableAttribute()]
    public class RentableRealEstateObjectDataContractBaseOfRealEstateEntity : RealEstateObjectDateDataContractBaseOfRealEstateEntity {
    }
    
    /// <summary>
    /// Lists only the leaf as known, since it is the last step above RealEstate.
    /// </summary>
    [System.Runtime.Serialization.DataContractAttribute(Name="RealEstateDataContractBase", Namespace="http://evvelix.vallera.eu/service/")]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(RealEstate))]
    [System.SerializableAttribute()]
    public class RealEstateDataContractBase : RentableRealEstateObjectDataContractBaseOfRealEstateEntity {
    }
    
    /// <summary>
    /// The leaf contract sits in the data namespace while its direct bases sit in the service
    /// namespace.
    /// </summary>
    [System.Runtime.Serialization.DataContractAttribute(Name="RealEstate", Namespace="http://evvelix.vallera.eu/data/")]
    [System.SerializableAttribute()]
    public class RealEstate : RealEstateDataContractBase {
    }
    
    /// <summary>
    /// QuantityDataContract is the only subtype this base accepts.
    /// </summary>
    [System.Runtime.Serialization.DataContractAttribute(Name="EntityDataContractBaseOfQuantityEntity", Namespace="http://evvelix.vallera.eu/data/")]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(QuantityDataContract))]
    [System.SerializableAttribute()]
    public class EntityDataContractBaseOfQuantityEntity : EntityDataContractBase {
    }
    
    /// <summary>
    /// Declares no members of its own, so its content is not exposed through typed properties.
    /// </summary>
    [System.Runtime.Serialization.DataContractAttribute(Name="QuantityDataContract", Namespace="http://evvelix.vallera.eu/data/")]
    [System.SerializableAttribute()]
    public class QuantityDataContract : EntityDataContractBaseOfQuantityEntity {
    }
    
    /// <summary>
    /// TypeText is the only subtype this base accepts.
    /// </summary>
    [System.Runtime.Serialization.DataContractAttribute(Name="EntityDataContractBaseOfTypeTextEntity", Namespace="http://evvelix.vallera.eu/data/")]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(TypeText))]
    [System.SerializableAttribute()]
    public class EntityDataContractBaseOfTypeTextEntity : EntityDataContractBase {
    }
    
    [System.Runtime.Serialization.DataContractAttribute(Name="TypeText", Namespace="http://evvelix.vallera.eu/data/")]
    [System.SerializableAttribute()]
    public class TypeText : EntityDataContractBaseOfTypeTextEntity {
    }
    
    /// <summary>
    /// Declares three known subtypes, so a member typed as this contract can receive any of them
    /// when the XML names one.
    /// </summary>
    [System.Runtime.Serialization.DataContractAttribute(Name="RentableRealEstateObject07491", Namespace="http://incit.vallera.eu/data/")]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(AdministrativeUnit07491))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(Building07491))]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(RealEstate07491))]
    [System.SerializableAttribute()]
    public class RentableRealEstateObject07491 : EntityDataContractBase {
    }
    
    /// <summary>
    /// Unlike most contracts here, it derives straight from EntityDataContractBase and declares
    /// Caption itself.
    /// </summary>
    [System.Runtime.Serialization.DataContractAttribute(Name="AssignmentRow07491", Namespace="http://incit.vallera.eu/data/")]
    [System.SerializableAttribute()]
    public class AssignmentRow07491 : EntityDataContractBase {
        [System.Runtime.Serialization.OptionalFieldAttribute()]
        private string CaptionField;
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string Caption {
            get {
                return this.CaptionField;
            }
            set {
                // Same reference rule as Document.Caption: only a different string instance raises
                // the event.
                if ((object.ReferenceEquals(this.CaptionField, value) != true)) {
                    this.CaptionField = value;
                    this.RaisePropertyChanged("Caption");
                }
            }
        }
    }
    
    [System.Runtime.Serialization.DataContractAttribute(Name="EntityErrorInfo", Namespace="http://incit.vallera.eu/data/")]
    [System.SerializableAttribute()]
    public class EntityErrorInfo : EntityDataContractBase {
    }
    
    /// <summary>
    /// The two filter contracts differ only in their contract Name, which is what the serializer
    /// matches.
    /// </summary>
    [System.Runtime.Serialization.DataContractAttribute(Name="FilterDataContractOfObjectType", Namespace="http://incit.vallera.eu/data/")]
    [System.SerializableAttribute()]
    public class FilterDataContractOfObjectType : EntityDataContractBase {
    }
    
    [System.Runtime.Serialization.DataContractAttribute(Name="FilterDataContractOfAssignmentStatus", Namespace="http://incit.vallera.eu/data/")]
    [System.SerializableAttribute()]
    public class FilterDataContractOfAssignmentStatus : EntityDataContractBase {
    }
    
    /// <summary>
    /// The byte base type only sets the storage; DataContractSerializer writes the member name,
    /// such as "ErrorReport", not the number.
    /// </summary>
    [System.Runtime.Serialization.DataContractAttribute(Name="AssignmentType", Namespace="http://incit.vallera.eu/data/")]
    public enum AssignmentType : byte {
        
        /// <summary>
        /// Numbering starts at 1, so default(AssignmentType), which is 0, matches no member and
        /// cannot be serialized.
        /// </summary>
        [System.Runtime.Serialization.EnumMemberAttribute()]
        ErrorReport = 1,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        Assignment = 2,
    }
    
    /// <summary>
    /// Only these three values can be read or written; any other name or value in the data makes
    /// serialization fail.
    /// </summary>
    [System.Runtime.Serialization.DataContractAttribute(Name="PerformStatus", Namespace="http://incit.vallera.eu/data/")]
    public enum PerformStatus : byte {
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        No = 0,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        Yes = 1,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        Wait = 2,
    }
    
    /// <summary>
    /// PrintStatus, ProjectBundle, PartProjectDebit and RealEstateOwnerType each list only None =
    /// 0, so any other value in a message fails to deserialize.
    /// </summary>
    [System.Runtime.Serialization.DataContractAttribute(Name="PrintStatus", Namespace="http://incit.vallera.eu/data/")]
    public enum PrintStatus : byte {
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        None = 0,
    }
    
    [System.Runtime.Serialization.DataContractAttribute(Name="ProjectBundle", Namespace="http://incit.vallera.eu/data/")]
    public enum ProjectBundle : byte {
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        None = 0,
    }
    
    [System.Runtime.Serialization.DataContractAttribute(Name="PartProjectDebit", Namespace="http://incit.vallera.eu/data/")]
    public enum PartProjectDebit : byte {
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        None = 0,
    }
    
    /// <summary>
    /// Sits in the same namespace as the real-estate data contracts rather than the assignment
    /// ones.
    /// </summary>
    [System.Runtime.Serialization.DataContractAttribute(Name="RealEstateOwnerType", Namespace="http://evvelix.vallera.eu/data/")]
    public enum RealEstateOwnerType : byte {
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        None = 0,
    }
}
