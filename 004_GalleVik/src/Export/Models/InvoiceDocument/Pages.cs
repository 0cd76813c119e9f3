/*
 * Holds a document's page list. Each Page is written directly inside Pages, and the constructor's
 * empty list writes none until pages are added.
 */
using System.Collections.Generic;
using System.Xml.Serialization;

namespace GalleVik.Export.Models.InvoiceDocument
{
    [XmlRoot(ElementName = "Pages", Namespace = "http://services.agresso.com/schema/ABWDocument/2005/05/13")]
    public class Pages
    {
        [XmlElement(ElementName = "Page", Namespace = "http://services.agresso.com/schema/ABWDocument/2005/05/13")]
        public List<Page> Page { get; set; }

        public Pages()
        {
            Page = new List<Page>();
        }
    }
}
