namespace IxneTor.Vallera {
    using System.Runtime.Serialization;
    
    
    /// <summary>
    /// Describes the type of invoice receiver.
    /// </summary>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.Runtime.Serialization.DataContractAttribute(Name="InvoiceReceiver", Namespace="http://incit.vallera.eu/data/")]
    public enum InvoiceReceiver : byte {
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        None = 0,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        Notifier = 2,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        Other = 4,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        ProjectCustomer = 3,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        Wait = 1,
    }
}
