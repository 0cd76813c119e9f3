/*
 * Maps one row element of a view's XML onto string properties, one per named child element,
 * leaving amounts and ids as raw text.
 */
using System.Xml;
using System.Xml.Serialization;

namespace GalleVik.Import.Models
{
    /// <summary>
    /// XmlRoot allows a single row element to be deserialized as this type on its own.
    /// </summary>
    [XmlRoot(ElementName = "AgressoQE")]
    public class SyncId
    {
        [XmlElement(ElementName = "_recno")]
        public string _recno { get; set; }
        [XmlElement(ElementName = "_section")]
        public string _section { get; set; }
        [XmlElement(ElementName = "tab")]
        public string Tab { get; set; }
        [XmlElement(ElementName = "amount")]
        public string Amount { get; set; }
        [XmlElement(ElementName = "apar_id")]
        public string Apar_id { get; set; }
        [XmlElement(ElementName = "description")]
        public string Description { get; set; }
        [XmlElement(ElementName = "ext_inv_ref")]
        public string Ext_inv_ref { get; set; }
    }
}
