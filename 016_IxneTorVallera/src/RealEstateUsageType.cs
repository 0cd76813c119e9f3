namespace IxneTor.Vallera {
    using System.Runtime.Serialization;
    
    
    /// <summary>
    /// Describes type of Usage
    /// </summary>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.Runtime.Serialization.DataContractAttribute(Name="RealEstateUsageType", Namespace="http://incit.vallera.eu/data/")]
    public enum RealEstateUsageType : byte {
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        None = 0,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        ResidentialHousing = 1,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        Industry = 2,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        ApartmentHousing = 3,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        Other = 4,
    }
}
