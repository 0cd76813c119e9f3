/*
 * Names one page of a document by number and file name. PageNo is a string, so the numbering
 * format is up to the caller, and each field is written only when non-null.
 */
using System.Xml.Serialization;

namespace GalleVik.Export.Models.InvoiceDocument
{
    [XmlRoot(ElementName = "Page", Namespace = "http://services.agresso.com/schema/ABWDocument/2005/05/13")]
    public class Page
    {
        [XmlElement(ElementName = "PageNo", Namespace = "http://services.agresso.com/schema/ABWDocument/2005/05/13")]
        public string PageNo { get; set; }
        [XmlElement(ElementName = "Filename", Namespace = "http://services.agresso.com/schema/ABWDocument/2005/05/13")]
        public string Filename { get; set; }
    }
}
