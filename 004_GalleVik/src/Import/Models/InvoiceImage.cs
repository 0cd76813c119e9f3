/*
 * Holds one invoice image record read by XmlSerializer from an AgressoQE element. It carries no
 * MapTo attributes and does not import their namespace. All fields are plain strings, so no
 * element content can fail to parse.
 */
using System.Xml.Serialization;

namespace GalleVik.Import.Models
{
    [XmlRoot(ElementName = "AgressoQE")]
    public class InvoiceImage
    {
        [XmlElement(ElementName = "_recno")]
        public string _recno { get; set; }
        [XmlElement(ElementName = "_section")]
        public string _section { get; set; }
        [XmlElement(ElementName = "tab")]
        public string Tab { get; set; }
        [XmlElement(ElementName = "doc_index_2")]
        public string Doc_index_2 { get; set; }
        [XmlElement(ElementName = "doc_type")]
        public string Doc_type { get; set; }
        /// <summary>
        /// Doc_guid and File_guid are strings, not Guid values, so text in any format loads
        /// unchanged.
        /// </summary>
        [XmlElement(ElementName = "doc_guid")]
        public string Doc_guid { get; set; }
        [XmlElement(ElementName = "file_guid")]
        public string File_guid { get; set; }
        [XmlElement(ElementName = "doc_index_1")]
        public string Doc_index_1 { get; set; }
        [XmlElement(ElementName = "doc_index_3")]
        public string Doc_index_3 { get; set; }
        [XmlElement(ElementName = "file_name")]
        public string File_name { get; set; }
        [XmlElement(ElementName = "file_suffix")]
        public string File_suffix { get; set; }
        [XmlElement(ElementName = "mime_type")]
        public string Mime_type { get; set; }
        [XmlElement(ElementName = "title")]
        public string Title { get; set; }
    }
}
