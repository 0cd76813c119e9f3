/*
 * Holds one supplier address record read by XmlSerializer from an AgressoQE element. It has the
 * same element set as CustomerAddress, with every field as plain text. The MapTo targets differ:
 * str_mailing_address, str_number, str_email, str_city, str_telephone, str_www and str_zipcode
 * replace the str_invoice_ names, and Url_path is mapped here but not there. Dim_value is the only
 * property passing true.
 */
using JalraTor.EntityFramework.Mapping;
using System.Xml.Serialization;

namespace GalleVik.Import.Models
{
    [XmlRoot(ElementName = "AgressoQE")]
    public class SupplierAddress
    {
        [XmlElement(ElementName = "_recno")]
        public string _recno { get; set; }
        [XmlElement(ElementName = "_section")]
        public string _section { get; set; }
        [XmlElement(ElementName = "tab")]
        public string Tab { get; set; }
        /// <summary>
        /// The \s+ and single-space arguments are the same as on both customer address types; only
        /// the target name, str_mailing_address, differs.
        /// </summary>
        [XmlElement(ElementName = "address")]
        [MapTo("str_mailing_address", false, "\\s+", " ")]
        public string Address { get; set; }
        [XmlElement(ElementName = "address_id")]
        public string Address_id { get; set; }
        [XmlElement(ElementName = "address_type")]
        public string Address_type { get; set; }
        [XmlElement(ElementName = "agr_user_id")]
        public string Agr_user_id { get; set; }
        [XmlElement(ElementName = "attribute_id")]
        public string Attribute_id { get; set; }
        [XmlElement(ElementName = "country_code")]
        public string Country_code { get; set; }
        [XmlElement(ElementName = "description")]
        public string Description { get; set; }
        /// <summary>
        /// Dim_value passes true and targets str_number, whereas CustomerAddress gives the same
        /// element the str_no target.
        /// </summary>
        [XmlElement(ElementName = "dim_value")]
        [MapTo("str_number", true)]
        public string Dim_value { get; set; }
        [XmlElement(ElementName = "e_mail")]
        [MapTo("str_email")]
        public string E_mail { get; set; }
        [XmlElement(ElementName = "e_mail_cc")]
        public string E_mail_cc { get; set; }
        [XmlElement(ElementName = "ean")]
        public string Ean { get; set; }
        [XmlElement(ElementName = "last_update")]
        public string Last_update { get; set; }
        [XmlElement(ElementName = "place")]
        [MapTo("str_city")]
        public string Place { get; set; }
        [XmlElement(ElementName = "pos_title")]
        public string Pos_title { get; set; }
        [XmlElement(ElementName = "province")]
        public string Province { get; set; }
        [XmlElement(ElementName = "sequence_no")]
        public string Sequence_no { get; set; }
        [XmlElement(ElementName = "tax_system")]
        public string Tax_system { get; set; }
        [XmlElement(ElementName = "telephone_1")]
        [MapTo("str_telephone")]
        public string Telephone_1 { get; set; }
        /// <summary>
        /// Only Telephone_1 carries a MapTo; the other six phone elements are read but left
        /// unmapped.
        /// </summary>
        [XmlElement(ElementName = "telephone_2")]
        public string Telephone_2 { get; set; }
        [XmlElement(ElementName = "telephone_3")]
        public string Telephone_3 { get; set; }
        [XmlElement(ElementName = "telephone_4")]
        public string Telephone_4 { get; set; }
        [XmlElement(ElementName = "telephone_5")]
        public string Telephone_5 { get; set; }
        [XmlElement(ElementName = "telephone_6")]
        public string Telephone_6 { get; set; }
        [XmlElement(ElementName = "telephone_7")]
        public string Telephone_7 { get; set; }
        /// <summary>
        /// Url_path is mapped to str_www here, whereas CustomerAddress reads the same element
        /// without any MapTo.
        /// </summary>
        [XmlElement(ElementName = "url_path")]
        [MapTo("str_www")]
        public string Url_path { get; set; }
        [XmlElement(ElementName = "user_id")]
        public string User_id { get; set; }
        [XmlElement(ElementName = "wf_state")]
        public string Wf_state { get; set; }
        /// <summary>
        /// Zip_code targets str_zipcode rather than the str_invoice_postcode used by both customer
        /// types.
        /// </summary>
        [XmlElement(ElementName = "zip_code")]
        [MapTo("str_zipcode")]
        public string Zip_code { get; set; }
    }
}
