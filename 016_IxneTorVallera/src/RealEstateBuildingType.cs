namespace IxneTor.Vallera {
    using System.Runtime.Serialization;
    
    
    /// <summary>
    /// Contains the realestate building type type as domainvalues
    /// </summary>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.Runtime.Serialization.DataContractAttribute(Name="RealEstateBuildingType", Namespace="http://incit.vallera.eu/data/")]
    public enum RealEstateBuildingType : byte {
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        None = 0,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        SemiDetachedHousing = 1,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        Detatched = 2,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        TerracedHousing = 3,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        LinkedHousing = 4,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        Neighbourhood = 5,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        HolidayHousing = 6,
    }
}
