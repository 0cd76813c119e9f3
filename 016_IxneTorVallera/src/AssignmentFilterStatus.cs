namespace IxneTor.Vallera {
    using System.Runtime.Serialization;
    
    
    /// <summary>
    /// Clients can search in Vallera by assignment status. This is the enumerator that is used to specify the criterium in the search.
    /// </summary>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.Runtime.Serialization.DataContractAttribute(Name="AssignmentFilterStatus", Namespace="http://incit.vallera.eu/data/")]
    public enum AssignmentFilterStatus : byte {
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        Active = 4,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        Charged = 30,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        Completed = 20,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        CompletedCharged = 38,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        CompletedProjectReported = 35,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        Dismissed = 45,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        NoStatus = 99,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        NotProjectReported = 25,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        NotVoid = 80,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        Registered = 5,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        Planned = 6,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        Performed = 15,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        InternalReview = 16,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        ExternalReview = 17,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        NotApproved = 18,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        PerformedCharged = 33,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        PerformedProjectReported = 32,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        ProjectReported = 28,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        Started = 7,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        Unmanaged = 0,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        Void = 66,
    }
}
