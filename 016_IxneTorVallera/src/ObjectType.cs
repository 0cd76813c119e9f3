namespace IxneTor.Vallera {
    using System.Runtime.Serialization;
    
    
    /// <summary>
    /// Specify object types in the Contact Entity
    /// </summary>
    [System.Flags()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.Runtime.Serialization.DataContractAttribute(Name="ObjectType", Namespace="http://incit.vallera.eu/data/")]
    public enum ObjectType : int {
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        None = 0,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        Company = 1,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        AdministrativeUnit = 2,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        RealEstate = 4,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        TenancyObject = 8,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        Building = 16,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        SurfaceOfLand = 32,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        BuildingPart = 64,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        Floor = 128,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        System = 256,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        Apartment = 512,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        Premises = 1024,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        Parking = 2048,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        OtherRentalObject = 4096,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        MaintenanceUnit = 8192,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        Room = 16384,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        Component = 32768,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        Contact = 65536,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        RentalPart = 131072,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        RentalObjectTypes = 7688,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        RealEstateTypes = 65535,
    }
}
