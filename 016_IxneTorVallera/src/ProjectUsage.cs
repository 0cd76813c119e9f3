namespace IxneTor.Vallera {
    using System.Runtime.Serialization;
    
    
    /// <summary>
    /// Defines how a project will be used: as a project, assignment or error report.
    /// </summary>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.Runtime.Serialization.DataContractAttribute(Name="ProjectUsage", Namespace="http://incit.vallera.eu/data/")]
    public enum ProjectUsage : byte {
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        EveryWhere = 0,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        OnlyProject = 1,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        OnlyAssignment = 2,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        OnlyErrorReport = 3,
        
        [System.Runtime.Serialization.EnumMemberAttribute()]
        AssignmentAndErrorReport = 4,
    }
}
