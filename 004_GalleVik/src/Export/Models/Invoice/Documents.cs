/*
 * Collects the attachment entries. Each Document is written flat inside Documents, and the
 * constructor's empty list writes none.
 */
using System.Collections.Generic;
using System.Xml.Serialization;

namespace GalleVik.Export.Models.Invoice
{
    [XmlType(Namespace = "http://services.agresso.com/schema/ABWSchemaLib/2011/11/14")]
    public class Documents
    {

        [XmlElement(ElementName = "Document", Namespace = "http://services.agresso.com/schema/ABWSchemaLib/2011/11/14")]
        public List<Document> Document { get; set; }

        public Documents()
        {
            Document = new List<Document>();
        }
    }
}
