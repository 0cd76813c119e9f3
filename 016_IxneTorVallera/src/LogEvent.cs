namespace IxneTor.Vallera {
    using System.Runtime.Serialization;
    
    
    /// <summary>
    /// Basic log events containing details about a specific log.
    /// </summary>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.Runtime.Serialization.DataContractAttribute(Name="LogEvent", Namespace="http://incit.vallera.eu/data/")]
    public enum LogEvent : int {
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        None = 0,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        AssignmentCreated = 1,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        AssignmentStarted = 7,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        AssignmentActivated = 5,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        AssignmentPerformed = 2,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        AssignmentCompleted = 3,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        AssignmentDismissed = 4,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        AssignmentVoided = 6,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        AddressCreated = 8,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        AssignmentAccepted = 9,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        AssignmentExported = 10,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        EmailSend = 12,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        SmsSend = 13,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        AssignmentInternalReview = 14,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        AssignmentExternalReview = 15,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        AssignmentNotApproved = 16,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        ResourceLogEventId = 18,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        DemandScenarioConnectionCreated = 100,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        DocumentConnectionAdded = 200,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        DocumentConnectionRemoved = 201,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        ContactCreated = 300,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        RealEstateObjectCreated = 400,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        AssignmentReverted = 401,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        AssignmentManualFeedback = 402,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        MergeContact = 501,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        MemberPropertyIncludedInMemberFee = 503,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        MemberPropertyWebserviceCalled = 505,
    }
}
