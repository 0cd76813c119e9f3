/*
 * Root element of the document-import XML: a header string, one Documents block and an
 * xsi:schemaLocation attribute.
 */
using System.Xml.Serialization;

namespace GalleVik.Export.Models.InvoiceDocument
{
    [XmlRoot(ElementName = "ABWDocument", Namespace = "http://services.agresso.com/schema/ABWDocument/2005/05/13")]
    public class ABWDocument
    {
        [XmlElement(ElementName = "Header", Namespace = "http://services.agresso.com/schema/ABWDocument/2005/05/13")]
        public string Header { get; set; }
        [XmlElement(ElementName = "Documents", Namespace = "http://services.agresso.com/schema/ABWDocument/2005/05/13")]
        public Documents Documents { get; set; }
        [XmlAttribute(AttributeName = "schemaLocation", Namespace = "http://www.w3.org/2001/XMLSchema-instance")]
        public string schemaLocation { get; set; }

        public ABWDocument()
        {
            this.Documents = new Documents();
            // The value pairs a namespace with its schema location, separated by a space, as
            // xsi:schemaLocation expects. Setting it here means every new document carries it.
            this.schemaLocation = "http://services.agresso.com/schema/ABWDocument/2005/05/13 http://services.agresso.com/schema/ABWDocument/2005/05/13/ABWDocument.xsd";
        }
    }
}
