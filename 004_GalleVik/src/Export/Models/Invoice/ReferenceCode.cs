/*
 * Carries one code, value and optional description; Header and DetailInfo both keep these in
 * lists, and each list sets its own element namespace.
 */
using System.Xml.Serialization;

namespace GalleVik.Export.Models.Invoice
{
    [XmlType(Namespace = "http://services.agresso.com/schema/ABWOrder/2011/11/14")]
    public class ReferenceCode
    {
        [XmlElement(ElementName = "Code", Namespace = "http://services.agresso.com/schema/ABWSchemaLib/2011/11/14")]
        public string Code { get; set; }
        [XmlElement(ElementName = "Value", Namespace = "http://services.agresso.com/schema/ABWSchemaLib/2011/11/14")]
        public string Value { get; set; }
        [XmlElement(ElementName = "Description", Namespace = "http://services.agresso.com/schema/ABWSchemaLib/2011/11/14")]
        public string Description { get; set; }

        /// <summary>
        /// Description is left out when null or empty; Code and Value are written whenever they are
        /// non-null.
        /// </summary>
        public bool ShouldSerializeDescription()
        {
            return !string.IsNullOrEmpty(Description);
        }
    }
}
