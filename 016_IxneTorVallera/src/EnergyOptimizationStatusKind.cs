namespace IxneTor.Vallera {
    using System.Runtime.Serialization;
    
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.Runtime.Serialization.DataContractAttribute(Name="EnergyOptimizationStatusKind", Namespace="http://schemas.datacontract.org/2004/07/Incit.Vallera.Business.Ao")]
    public enum EnergyOptimizationStatusKind : byte {
        
        /// <summary>
        /// I normal intervall
        /// </summary>
        [System.Runtime.Serialization.EnumMemberAttribute()]
        Normal = 0,
        
        /// <summary>
        /// Lite avvikelse
        /// </summary>
        [System.Runtime.Serialization.EnumMemberAttribute()]
        SmallDeviation = 4,
        
        /// <summary>
        /// Stor avvikelse
        /// </summary>
        [System.Runtime.Serialization.EnumMemberAttribute()]
        LargeDeviation = 9,
    }
}
