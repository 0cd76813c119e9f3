/*
 * Holds one price record read by XmlSerializer from an AgressoQE element. Only two properties
 * carry MapTo: Article names str_no with true, and Sales_amt names dec_price with the extra
 * arguments false, two empty strings and 2.
 */
using JalraTor.EntityFramework.Mapping;
using System.Xml.Serialization;

namespace GalleVik.Import.Models
{
    [XmlRoot(ElementName = "AgressoQE")]
    public class Price
    {
        [XmlElement(ElementName = "_recno")]
        public string _recno { get; set; }
        [XmlElement(ElementName = "_section")]
        public string _section { get; set; }
        [XmlElement(ElementName = "tab")]
        public string Tab { get; set; }
        [XmlElement(ElementName = "add_up")]
        public string Add_up { get; set; }
        [XmlElement(ElementName = "address_id")]
        public string Address_id { get; set; }
        [XmlElement(ElementName = "apar_gr_id")]
        public string Apar_gr_id { get; set; }
        [XmlElement(ElementName = "apar_id")]
        public string Apar_id { get; set; }
        [XmlElement(ElementName = "article_id")]
        public string Article_id { get; set; }
        /// <summary>
        /// A property named Article is legal here because the enclosing type is Price. The blank
        /// line does not detach the attributes above it.
        /// </summary>
        [XmlElement(ElementName = "article")]

        [MapTo("str_no", true)]
        public string Article { get; set; }
        [XmlElement(ElementName = "currency")]
        public string Currency { get; set; }
        /// <summary>
        /// Date_from and Date_to are strings, so date ranges are never parsed or checked during
        /// loading.
        /// </summary>
        [XmlElement(ElementName = "date_from")]
        public string Date_from { get; set; }
        [XmlElement(ElementName = "date_to")]
        public string Date_to { get; set; }
        [XmlElement(ElementName = "last_update")]
        public string Last_update { get; set; }
        [XmlElement(ElementName = "multiplier")]
        public string Multiplier { get; set; }
        [XmlElement(ElementName = "price_code")]
        public string Price_code { get; set; }
        /// <summary>
        /// Sales_amt is a non-nullable decimal: a missing element gives 0, while empty or
        /// non-numeric text throws during deserialization.
        /// </summary>
        [XmlElement(ElementName = "sales_amt")]

        [MapTo("dec_price", false, "", "", 2)]
        public decimal Sales_amt { get; set; }
        [XmlElement(ElementName = "unit_code")]
        public string Unit_code { get; set; }
        [XmlElement(ElementName = "user_id")]
        public string User_id { get; set; }
        [XmlElement(ElementName = "price_gr")]
        public string Price_gr { get; set; }
    }
}
