namespace IxneTor.Vallera
{
    using System.Runtime.Serialization;

    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.Runtime.Serialization.DataContractAttribute(Name="AdministrativeUnit07491", Namespace="http://incit.vallera.eu/data/")]
    [System.SerializableAttribute()]
    public class AdministrativeUnit07491 : RentableRealEstateObject07491
    {
    }
}
