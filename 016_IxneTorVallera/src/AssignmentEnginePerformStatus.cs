namespace IxneTor.Vallera {
    using System.Runtime.Serialization;
    
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.Runtime.Serialization.DataContractAttribute(Name="AssignmentEngine.PerformStatus", Namespace="http://schemas.datacontract.org/2004/07/Incit.Vallera.Business.Ao")]
    public enum AssignmentEnginePerformStatus : byte {
        
        /// <summary>
        /// kan ej åtgärdas i Assignment Engine
        /// </summary>
        [System.Runtime.Serialization.EnumMemberAttribute()]
        No = 0,
        
        /// <summary>
        /// kan åtgärdas i Assignment Engine
        /// </summary>
        [System.Runtime.Serialization.EnumMemberAttribute()]
        Yes = 1,
        
        /// <summary>
        /// beslut kan ej tas i Assignment Engine
        /// </summary>
        [System.Runtime.Serialization.EnumMemberAttribute()]
        Wait = 2,
    }
}
