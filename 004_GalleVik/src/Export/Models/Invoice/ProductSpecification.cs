/*
 * Pairs a sequence number with a line of text; SeqNo is a plain int, so it is written as 0 when
 * never set.
 */
using System.Xml.Serialization;

namespace GalleVik.Export.Models.Invoice
{
    [XmlType(Namespace = "http://services.agresso.com/schema/ABWSchemaLib/2011/11/14")]
    public class ProductSpecification
    {
        [XmlElement(ElementName = "SeqNo", Namespace = "http://services.agresso.com/schema/ABWSchemaLib/2011/11/14")]
        public int SeqNo { get; set; }
        [XmlElement(ElementName = "Info", Namespace = "http://services.agresso.com/schema/ABWSchemaLib/2011/11/14")]
        public string Info { get; set; }
    }
}
