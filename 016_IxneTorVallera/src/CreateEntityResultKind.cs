namespace IxneTor.Vallera {
    using System.Runtime.Serialization;
    
    
    /// <summary>
    /// An enumeration holding the status of the request
    /// </summary>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.Runtime.Serialization.DataContractAttribute(Name="CreateEntityResultKind", Namespace="http://incit.vallera.eu/data/")]
    public enum CreateEntityResultKind : int {
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        Success = 0,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        FailureIncorrectCompany = 1,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        FailureValidationException = 2,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        FailureException = 4,
    }
}
