/*
 * Describes one file attached to the invoice: its line number, original name, MIME type and
 * content. DocumentData is a string, so any binary content must already be text-encoded by the
 * caller.
 */
using System.Xml.Serialization;

namespace GalleVik.Export.Models.Invoice
{
    [XmlType(Namespace = "http://services.agresso.com/schema/ABWSchemaLib/2011/11/14")]
    public class Document
    {
        /// <summary>
        /// This int has no ShouldSerialize method, so it is written as 0 when unset; the string
        /// members are left out only when null.
        /// </summary>
        [XmlElement(ElementName = "DocumentLine", Namespace = "http://services.agresso.com/schema/ABWSchemaLib/2011/11/14")]
        public int DocumentLine { get; set; }
        [XmlElement(ElementName = "OriginalDocumentName", Namespace = "http://services.agresso.com/schema/ABWSchemaLib/2011/11/14")]
        public string OriginalDocumentName { get; set; }
        [XmlElement(ElementName = "MimeType", Namespace = "http://services.agresso.com/schema/ABWSchemaLib/2011/11/14")]
        public string MimeType { get; set; }
        [XmlElement(ElementName = "DocumentData", Namespace = "http://services.agresso.com/schema/ABWSchemaLib/2011/11/14")]
        public string DocumentData { get; set; }
    }
}
