namespace IxneTor.Vallera {
    using System.Runtime.Serialization;
    
    
    /// <summary>
    /// Describes the importance level of the log
    /// </summary>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.Runtime.Serialization.DataContractAttribute(Name="LogTypeKind", Namespace="http://schemas.datacontract.org/2004/07/Incit.Vallera.Business.Cm")]
    public enum LogTypeKind1 : byte {
        
        /// <summary>
        /// Importance level: normal
        /// </summary>
        [System.Runtime.Serialization.EnumMemberAttribute()]
        Info = 1,
        
        /// <summary>
        /// Importance level: warning
        /// </summary>
        [System.Runtime.Serialization.EnumMemberAttribute()]
        Warning = 2,
        
        /// <summary>
        /// Importance level: error
        /// </summary>
        [System.Runtime.Serialization.EnumMemberAttribute()]
        Error = 3,
        
        /// <summary>
        /// Importance level: processlog
        /// </summary>
        [System.Runtime.Serialization.EnumMemberAttribute()]
        RealEstateImport = 4,
    }
}
