namespace IxneTor.Vallera {
    using System.Runtime.Serialization;
    
    
    /// <summary>
    /// Representerar möjliga värden som MobileStatus har
    /// </summary>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.Runtime.Serialization.DataContractAttribute(Name="MobileStatus", Namespace="http://incit.vallera.eu/data/")]
    public enum MobileStatus : byte {
        
        /// <summary>
        /// Ingen
        /// </summary>
        [System.Runtime.Serialization.EnumMemberAttribute()]
        None = 0,
        
        /// <summary>
        /// Accepterad
        /// </summary>
        [System.Runtime.Serialization.EnumMemberAttribute()]
        Accepted = 3,
        
        /// <summary>
        /// Avvisad
        /// </summary>
        [System.Runtime.Serialization.EnumMemberAttribute()]
        Rejected = 2,
        
        /// <summary>
        /// Anbud (icke-aktuell/ej nu)
        /// </summary>
        [System.Runtime.Serialization.EnumMemberAttribute()]
        Wait = 1,
    }
}
