/*
 * One scanned document entry: an external id, a type, two index values with their OK flags, and
 * its pages. It shares its class name with the invoice attachment Document but lives in another C#
 * namespace, so code using both must qualify one.
 */
using System.Xml.Serialization;

namespace GalleVik.Export.Models.InvoiceDocument
{
    [XmlRoot(ElementName = "Document", Namespace = "http://services.agresso.com/schema/ABWDocument/2005/05/13")]
    public class Document
    {
        /// <summary>
        /// ExternalDocId alone is placed in the second namespace; the other members use the
        /// document namespace.
        /// </summary>
        [XmlElement(ElementName = "ExternalDocId", Namespace = "http://services.agresso.com/schema/ABWSchemaLib/2005/05/13")]
        public string ExternalDocId { get; set; }
        [XmlElement(ElementName = "DocType", Namespace = "http://services.agresso.com/schema/ABWDocument/2005/05/13")]
        public string DocType { get; set; }
        [XmlElement(ElementName = "DocIndex1", Namespace = "http://services.agresso.com/schema/ABWDocument/2005/05/13")]
        public string DocIndex1 { get; set; }
        [XmlElement(ElementName = "DocIndex1OK", Namespace = "http://services.agresso.com/schema/ABWDocument/2005/05/13")]
        public string DocIndex1OK { get; set; }
        [XmlElement(ElementName = "DocIndex2", Namespace = "http://services.agresso.com/schema/ABWDocument/2005/05/13")]
        public string DocIndex2 { get; set; }
        [XmlElement(ElementName = "DocIndex2OK", Namespace = "http://services.agresso.com/schema/ABWDocument/2005/05/13")]
        public string DocIndex2OK { get; set; }
        [XmlElement(ElementName = "Pages", Namespace = "http://services.agresso.com/schema/ABWDocument/2005/05/13")]
        public Pages Pages { get; set; }

        public Document()
        {
            // Pages starts empty, so a Pages element with no Page children is written until pages
            // are added.
            Pages = new Pages();
        }
    }
}
