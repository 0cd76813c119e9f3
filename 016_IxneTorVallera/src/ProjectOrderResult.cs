namespace IxneTor.Vallera {
    using System.Runtime.Serialization;
    
    
    /// <summary>
    /// Project order status used by the project entity in Vallera.
    /// </summary>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.Runtime.Serialization.DataContractAttribute(Name="ProjectOrderResult", Namespace="http://schemas.datacontract.org/2004/07/Incit.Vallera.Business.Pr")]
    public enum ProjectOrderResult : byte {
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        None = 0,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        FirstContact = 1,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        BusinessPotential = 2,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        Procurement = 4,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        Offer = 5,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        Negociation = 7,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        Closed = 3,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        Lost = 6,
    }
}
