/*
 * Holds the tax, relation, allocation and template settings and the reference codes that the XML
 * serializer writes for one invoice detail. The type sits in one XML namespace, while each of its
 * elements is written in a second namespace. The ShouldSerialize methods keep unset optional
 * values out of the output.
 */
using System.Collections.Generic;
using System.Xml.Serialization;

namespace GalleVik.Export.Models.Invoice
{
    [XmlType(Namespace = "http://services.agresso.com/schema/ABWOrder/2011/11/14")]
    public class DetailInfo
    {
        /// <summary>
        /// This is a plain int, so it is always written, as 0 when never set.
        /// </summary>
        [XmlElement(ElementName = "UseLineTotal", Namespace = "http://services.agresso.com/schema/ABWSchemaLib/2011/11/14")]
        public int UseLineTotal { get; set; }
        [XmlElement(ElementName = "RelValue", Namespace = "http://services.agresso.com/schema/ABWSchemaLib/2011/11/14")]
        public string RelValue { get; set; }
        [XmlElement(ElementName = "TaxCode", Namespace = "http://services.agresso.com/schema/ABWSchemaLib/2011/11/14")]
        public string TaxCode { get; set; }
        [XmlElement(ElementName = "TaxSystem", Namespace = "http://services.agresso.com/schema/ABWSchemaLib/2011/11/14")]
        public string TaxSystem { get; set; }
        [XmlElement(ElementName = "AllocationKey", Namespace = "http://services.agresso.com/schema/ABWSchemaLib/2011/11/14")]
        public short? AllocationKey { get; set; }
        [XmlElement(ElementName = "TemplateId", Namespace = "http://services.agresso.com/schema/ABWSchemaLib/2011/11/14")]
        public int? TemplateId { get; set; }
        [XmlElement(ElementName = "ReferenceCode", Namespace = "http://services.agresso.com/schema/ABWSchemaLib/2011/11/14")]
        public List<ReferenceCode> ReferenceCode { get; set; }
        
        public DetailInfo()
        {
            // Starting with an empty list lets callers add codes directly, and an empty list
            // writes no ReferenceCode elements.
            ReferenceCode = new List<ReferenceCode>();
        }

        /// <summary>
        /// The serializer finds this method by name; a null or an empty RelValue is left out.
        /// </summary>
        public bool ShouldSerializeRelValue()
        {
            return !string.IsNullOrEmpty(RelValue);
        }
        /// <summary>
        /// AllocationKey is left out while null, and TemplateId below works the same way.
        /// </summary>
        public bool ShouldSerializeAllocationKey()
        {
            return AllocationKey.HasValue;
        }
        public bool ShouldSerializeTemplateId()
        {
            return TemplateId.HasValue;
        }
    }
}
