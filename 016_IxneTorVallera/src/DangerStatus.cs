namespace IxneTor.Vallera {
    using System.Runtime.Serialization;
    
    
    /// <summary>
    /// Describes if the assignment has ZCA worstings
    /// </summary>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.Runtime.Serialization.DataContractAttribute(Name="DangerStatus", Namespace="http://incit.vallera.eu/data/")]
    public enum DangerStatus : byte {
        
        /// <summary>
        /// Assignment has no ZCA worstings
        /// </summary>
        [System.Runtime.Serialization.EnumMemberAttribute()]
        None = 0,
        
        /// <summary>
        /// Assignment has ZCA worstings
        /// </summary>
        [System.Runtime.Serialization.EnumMemberAttribute()]
        Created = 2,
        
        /// <summary>
        /// Assignment has ZCA worstings
        /// </summary>
        [System.Runtime.Serialization.EnumMemberAttribute()]
        Performed = 4,
        
        /// <summary>
        /// Assignment has ZCA worstings
        /// </summary>
        [System.Runtime.Serialization.EnumMemberAttribute()]
        Approved = 7,
    }
}
