namespace IxneTor.Vallera {
    using System.Runtime.Serialization;
    
    
    /// <summary>
    /// Status used by the assignment entity in Vallera.
    /// </summary>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.Runtime.Serialization.DataContractAttribute(Name="AssignmentStatus", Namespace="http://incit.vallera.eu/data/")]
    public enum AssignmentStatus : byte {
        
        /// <summary>
        /// Unmanaged status is 0, meaning no operation or no status already set.
        /// </summary>
        [System.Runtime.Serialization.EnumMemberAttribute()]
        Unmanaged = 0,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        Active = 4,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        Accepted = 6,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        Started = 7,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        Performed = 15,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        InternalReview = 16,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        ExternalReview = 17,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        NotApproved = 18,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        Completed = 20,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        Dismiss = 45,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        Void = 66,
    }
}
