namespace IxneTor.Vallera {
    using System.Runtime.Serialization;
    
    
    /// <summary>
    /// Status used by the project entity in Vallera.
    /// </summary>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.Runtime.Serialization.DataContractAttribute(Name="ProjectStatus", Namespace="http://incit.vallera.eu/data/")]
    public enum ProjectStatus : byte {
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        Registered = 0,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        Open = 1,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        Void = 6,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        Closed = 9,
    }
}
