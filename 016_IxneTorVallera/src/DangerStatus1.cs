namespace IxneTor.Vallera {
    using System.Runtime.Serialization;
    
    
    /// <summary>
    /// Describes ZCA Status, used for the angel assignment
    /// </summary>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.Runtime.Serialization.DataContractAttribute(Name="DangerStatus", Namespace="http://schemas.datacontract.org/2004/07/Incit.Vallera.Business.Ao.Constant")]
    public enum DangerStatus1 : byte {
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        None = 0,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        Created = 2,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        Performed = 4,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        Approved = 7,
    }
}
