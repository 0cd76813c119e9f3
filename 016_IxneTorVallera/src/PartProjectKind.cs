namespace IxneTor.Vallera {
    using System.Runtime.Serialization;
    
    
    /// <summary>
    /// Part project kind match the connectible objects
    /// </summary>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.Runtime.Serialization.DataContractAttribute(Name="PartProjectKind", Namespace="http://incit.vallera.eu/data/")]
    public enum PartProjectKind : byte {
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        None = 0,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        Assignment = 2,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        ErrorReport = 1,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        PartProject = 3,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        PlannedMaintenance = 5,
    }
}
