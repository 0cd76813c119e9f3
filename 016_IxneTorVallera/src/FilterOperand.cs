namespace IxneTor.Vallera {
    using System.Runtime.Serialization;
    
    
    /// <summary>
    /// Defines the operands to be used in a filter.
    /// </summary>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.Runtime.Serialization.DataContractAttribute(Name="FilterOperand", Namespace="http://incit.vallera.eu/data/")]
    public enum FilterOperand : int {
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        None = 0,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        Equal = 1,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        IsEmpty = 2048,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        Less = 2,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        More = 4,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        LessOrEqual = 8,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        MoreOrEqual = 16,
    }
}
