/*
 * Holds one article record that XmlSerializer reads from an element named AgressoQE, binding each
 * public property to the child element named in its XmlElement attribute rather than to the
 * property name. Almost every field is plain text, so any content, including an empty element,
 * loads unchanged. Only Purch_amt and Unit_price are decimals, and they must hold parseable
 * numbers. Three properties also carry a MapTo attribute, naming str_name, str_no and
 * dec_pricebuy, and ArticleName is the only one of these that passes true as the second argument.
 */
using System.Xml.Serialization;
using JalraTor.EntityFramework.Mapping;

namespace GalleVik.Import.Models
{
    /// <summary>
    /// XmlRoot only names the expected root element when this type is deserialized on its own;
    /// every record type in this folder declares the same AgressoQE name, so the root name cannot
    /// tell them apart.
    /// </summary>
    [XmlRoot(ElementName = "AgressoQE")]
    public class Article
    {
        /// <summary>
        /// Binding goes by the ElementName string, so renaming the _recno property would not change
        /// which element it reads.
        /// </summary>
        [XmlElement(ElementName = "_recno")]
        public string _recno { get; set; }
        [XmlElement(ElementName = "_section")]
        public string _section { get; set; }
        [XmlElement(ElementName = "tab")]
        public string Tab { get; set; }
        [XmlElement(ElementName = "amount_set")]
        public string Amount_set { get; set; }
        [XmlElement(ElementName = "apar_id")]
        public string Apar_id { get; set; }
        [XmlElement(ElementName = "art_descr")]
        [MapTo("str_name")]
        public string Art_descr { get; set; }
        [XmlElement(ElementName = "art_gr_id")]
        public string Art_gr_id { get; set; }
        /// <summary>
        /// The element "article" feeds a property called ArticleName because a member named Article
        /// would not compile inside class Article. This is the only MapTo in Article that passes
        /// true.
        /// </summary>
        [XmlElement(ElementName = "article")]
        [MapTo("str_no", true)]
        public string ArticleName { get; set; }
        [XmlElement(ElementName = "article_id")]
        public string Article_id { get; set; }
        [XmlElement(ElementName = "bflag")]
        public string Bflag { get; set; }
        [XmlElement(ElementName = "bonus_type")]
        public string Bonus_type { get; set; }
        [XmlElement(ElementName = "contract_ctr")]
        public string Contract_ctr { get; set; }
        [XmlElement(ElementName = "contract_id")]
        public string Contract_id { get; set; }
        /// <summary>
        /// Date_limitted and Last_update are kept as strings, so their text is never parsed as a
        /// date and no date format can make loading fail.
        /// </summary>
        [XmlElement(ElementName = "date_limitted")]
        public string Date_limitted { get; set; }
        [XmlElement(ElementName = "disc_type")]
        public string Disc_type { get; set; }
        [XmlElement(ElementName = "dummy_flag")]
        public string Dummy_flag { get; set; }
        [XmlElement(ElementName = "ean")]
        public string Ean { get; set; }
        [XmlElement(ElementName = "fixed_contract")]
        public string Fixed_contract { get; set; }
        [XmlElement(ElementName = "formula_id")]
        public string Formula_id { get; set; }
        [XmlElement(ElementName = "formula_id2")]
        public string Formula_id2 { get; set; }
        [XmlElement(ElementName = "guarantee")]
        public string Guarantee { get; set; }
        [XmlElement(ElementName = "kit_type")]
        public string Kit_type { get; set; }
        [XmlElement(ElementName = "last_update")]
        public string Last_update { get; set; }
        [XmlElement(ElementName = "last_used")]
        public string Last_used { get; set; }
        [XmlElement(ElementName = "location")]
        public string Location { get; set; }
        [XmlElement(ElementName = "lot_flag")]
        public string Lot_flag { get; set; }
        [XmlElement(ElementName = "nick_name")]
        public string Nick_name { get; set; }
        [XmlElement(ElementName = "order_level")]
        public string Order_level { get; set; }
        [XmlElement(ElementName = "order_val")]
        public string Order_val { get; set; }
        [XmlElement(ElementName = "overrun")]
        public string Overrun { get; set; }
        [XmlElement(ElementName = "price_gr")]
        public string Price_gr { get; set; }
        /// <summary>
        /// As a non-nullable decimal, Purch_amt stays 0 when the element is missing. An empty
        /// element makes deserialization throw. Parsing uses the invariant XML number format, so
        /// "12.50" reads as 12.50, while "12,50" throws.
        /// </summary>
        [XmlElement(ElementName = "purch_amt")]
        public decimal Purch_amt { get; set; }
        [XmlElement(ElementName = "purch_rule")]
        public string Purch_rule { get; set; }
        [XmlElement(ElementName = "rent_flag")]
        public string Rent_flag { get; set; }
        [XmlElement(ElementName = "serial_cat")]
        public string Serial_cat { get; set; }
        [XmlElement(ElementName = "serial_flag")]
        public string Serial_flag { get; set; }
        [XmlElement(ElementName = "status")]
        public string Status { get; set; }
        [XmlElement(ElementName = "stock_flag")]
        public string Stock_flag { get; set; }
        [XmlElement(ElementName = "struct_flag")]
        public string Struct_flag { get; set; }
        [XmlElement(ElementName = "tax_code_po")]
        public string Tax_code_po { get; set; }
        [XmlElement(ElementName = "unique_flag")]
        public string Unique_flag { get; set; }
        [XmlElement(ElementName = "unit_code")]
        public string Unit_code { get; set; }
        /// <summary>
        /// Unit_price follows the same decimal parsing rules as Purch_amt. Its MapTo names
        /// dec_pricebuy, passes false, two empty strings and 2.
        /// </summary>
        [XmlElement(ElementName = "unit_price")]
        [MapTo("dec_pricebuy", false, "", "", 2)]
        public decimal Unit_price { get; set; }
        [XmlElement(ElementName = "unit_value")]
        public string Unit_value { get; set; }
        [XmlElement(ElementName = "user_id")]
        public string User_id { get; set; }
        [XmlElement(ElementName = "value_1")]
        public string Value_1 { get; set; }
        [XmlElement(ElementName = "warehouse")]
        public string Warehouse { get; set; }
        [XmlElement(ElementName = "weight")]
        public string Weight { get; set; }
        [XmlElement(ElementName = "weight_code")]
        public string Weight_code { get; set; }
        [XmlElement(ElementName = "volume")]
        public string Volume { get; set; }
        [XmlElement(ElementName = "volume_code")]
        public string Volume_code { get; set; }
    }
}
