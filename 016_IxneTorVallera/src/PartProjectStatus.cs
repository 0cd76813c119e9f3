namespace IxneTor.Vallera {
    using System.Runtime.Serialization;
    
    
    /// <summary>
    /// Status used by part project.
    /// </summary>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.Runtime.Serialization.DataContractAttribute(Name="PartProjectStatus", Namespace="http://incit.vallera.eu/data/")]
    public enum PartProjectStatus : byte {
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        Registered = 0,
        
        /// <summary>
        /// Only used in Part Projects arising from a Project Flow Group
        /// </summary>
        [System.Runtime.Serialization.EnumMemberAttribute()]
        Open = 1,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        Void = 6,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        Closed = 9,
    }
}
