/*
 * Holds one customer record read by XmlSerializer from an AgressoQE element. Every field is a
 * string, so no element content can fail parsing. Most properties carry a MapTo naming a str_
 * target. Apar_id is the only one passing true, and Address is the only one passing extra pattern
 * arguments.
 */
using JalraTor.EntityFramework.Mapping;
using System.Xml.Serialization;

namespace GalleVik.Import.Models
{
    [XmlRoot(ElementName = "AgressoQE")]
    public class Customer
    {
        [XmlElement(ElementName = "_recno")]
        public string _recno { get; set; }
        [XmlElement(ElementName = "_section")]
        public string _section { get; set; }
        [XmlElement(ElementName = "tab")]
        public string Tab { get; set; }
        /// <summary>
        /// The third MapTo argument, \s+, matches any run of whitespace, including spaces, tabs and
        /// line breaks. The fourth argument is a single space.
        /// </summary>
        [XmlElement(ElementName = "address")]
        [MapTo("str_invoice_address1", false, "\\s+", " ")]
        public string Address { get; set; }
        [XmlElement(ElementName = "apar_name")]
        [MapTo("str_assigner")]
        public string Apar_name { get; set; }
        [XmlElement(ElementName = "comp_reg_no")]
        [MapTo("str_corporateno")]
        public string Comp_reg_no { get; set; }
        /// <summary>
        /// Apar_gr_id and Last_update have no MapTo attribute, unlike the fields around them.
        /// </summary>
        [XmlElement(ElementName = "apar_gr_id")]
        public string Apar_gr_id { get; set; }
        [XmlElement(ElementName = "apar_id")]
        [MapTo("str_no", true)]
        public string Apar_id { get; set; }
        [XmlElement(ElementName = "place")]
        [MapTo("str_invoice_city")]
        public string Place { get; set; }
        [XmlElement(ElementName = "zip_code")]
        [MapTo("str_invoice_postcode")]
        public string Zip_code { get; set; }
        [XmlElement(ElementName = "e_mail")]
        [MapTo("str_invoice_email")]
        public string E_mail { get; set; }
        [XmlElement(ElementName = "last_update")]
        public string Last_update { get; set; }
        [XmlElement(ElementName = "telephone_1")]
        [MapTo("str_invoice_phone")]
        public string Telephone_1 { get; set; }
        [XmlElement(ElementName = "terms_id")]
        [MapTo("str_paycond")]
        public string Terms_id { get; set; }
        [XmlElement(ElementName = "motpart")]
        [MapTo("str_customer_category")]
        public string Motpart { get; set; }
    }
}
