/*
 * Wraps exactly one Document rather than a list. The constructor creates it, so its nested Pages
 * is ready as well.
 */
using System.Xml.Serialization;

namespace GalleVik.Export.Models.InvoiceDocument
{
    [XmlRoot(ElementName = "Documents", Namespace = "http://services.agresso.com/schema/ABWDocument/2005/05/13")]
    public class Documents
    {
        [XmlElement(ElementName = "Document", Namespace = "http://services.agresso.com/schema/ABWDocument/2005/05/13")]
        public Document Document { get; set; }

        public Documents()
        {
            this.Document = new Document();
        }
    }
}
