namespace IxneTor.Vallera {
    using System.Runtime.Serialization;
    
    
    /// <summary>
    /// Defines the type of the documentconnection
    /// </summary>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.Runtime.Serialization.DataContractAttribute(Name="DocumentConnectionType", Namespace="http://incit.vallera.eu/data/")]
    public enum DocumentConnectionType : byte {
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        Property = 1,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        Document = 2,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        DocumentFolder = 3,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        Contract = 4,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        Project = 5,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        SuppliersInvoice = 6,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        Asset = 7,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        Contact = 8,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        Assignment = 9,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        OperationsCalculusVersion = 10,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        Loan = 11,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        CustomerInvoice = 12,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        MaintenanceProduct = 13,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        Verification = 14,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        Agreement = 15,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        RoomType = 16,
        
        /// <summary>
        /// Defining a conenction on an optional item product
        /// </summary>
        [System.Runtime.Serialization.EnumMemberAttribute()]
        OptionalItemProduct = 17,
        
        /// <summary>
        /// Defining a conenction on an optional item product group
        /// </summary>
        [System.Runtime.Serialization.EnumMemberAttribute()]
        OptionalItemProductGroup = 18,
        
        /// <summary>
        /// Defining a conenction on an optional item product collection
        /// </summary>
        [System.Runtime.Serialization.EnumMemberAttribute()]
        OptionalItemProductCollection = 19,
        
        /// <summary>
        /// Defining a conenction on an optional item product collection area
        /// </summary>
        [System.Runtime.Serialization.EnumMemberAttribute()]
        OptionalItemProductCollectionArea = 20,
    }
}
