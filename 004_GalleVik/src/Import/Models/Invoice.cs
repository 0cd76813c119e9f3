/*
 * Holds one invoice record read by XmlSerializer from an AgressoQE element. Unlike the other
 * record types in this folder, several fields are typed: five dates and Last_update are DateTime,
 * and Amount is a nullable decimal. XmlSerializer parses these while reading, so a malformed value
 * stops deserialization instead of loading as text. Voucher_no is the only property with a MapTo,
 * naming int_documentno and passing true.
 */
using System;
using System.Xml.Serialization;
using JalraTor.EntityFramework.Mapping;

namespace GalleVik.Import.Models
{
    [XmlRoot(ElementName = "AgressoQE")]
    public class Invoice
    {
        [XmlElement(ElementName = "_recno")]
        public string _recno { get; set; }
        [XmlElement(ElementName = "_section")]
        public string _section { get; set; }
        [XmlElement(ElementName = "tab")]
        public string Tab { get; set; }
        [XmlElement(ElementName = "account")]
        public string Account { get; set; }
        [XmlElement(ElementName = "pay_currency")]
        public string Pay_currency { get; set; }
        [XmlElement(ElementName = "pay_currency2")]
        public string Pay_currency2 { get; set; }
        /// <summary>
        /// The DateTime fields need XML Schema dateTime text. A missing element leaves
        /// DateTime.MinValue, and an empty element throws during deserialization. Arrival_date2
        /// follows the same rule.
        /// </summary>
        [XmlElement(ElementName = "arrival_date")]
        public DateTime Arrival_date { get; set; }
        [XmlElement(ElementName = "arrival_date2")]
        public DateTime Arrival_date2 { get; set; }
        [XmlElement(ElementName = "due_date")]
        public DateTime Due_date { get; set; }
        /// <summary>
        /// Due_date2 is a string, unlike Due_date, so its text is kept as is and never parsed.
        /// </summary>
        [XmlElement(ElementName = "due_date2")]
        public string Due_date2 { get; set; }
        /// <summary>
        /// As a nullable decimal, Amount stays null when the element is missing or marked xsi:nil.
        /// Empty text still throws, because only nil yields null.
        /// </summary>
        [XmlElement(ElementName = "amount")]
        public decimal? Amount { get; set; }
        [XmlElement(ElementName = "apar_id")]
        public string Apar_id { get; set; }
        [XmlElement(ElementName = "apar_type")]
        public string Apar_type { get; set; }
        [XmlElement(ElementName = "att_1_id")]
        public string Att_1_id { get; set; }
        [XmlElement(ElementName = "att_2_id")]
        public string Att_2_id { get; set; }
        [XmlElement(ElementName = "att_3_id")]
        public string Att_3_id { get; set; }
        [XmlElement(ElementName = "att_4_id")]
        public string Att_4_id { get; set; }
        [XmlElement(ElementName = "att_5_id")]
        public string Att_5_id { get; set; }
        [XmlElement(ElementName = "att_6_id")]
        public string Att_6_id { get; set; }
        [XmlElement(ElementName = "att_7_id")]
        public string Att_7_id { get; set; }
        /// <summary>
        /// Cur_amount is text, not a number, so unlike Amount it never fails parsing.
        /// </summary>
        [XmlElement(ElementName = "cur_amount")]
        public string Cur_amount { get; set; }
        [XmlElement(ElementName = "currency")]
        public string Currency { get; set; }
        [XmlElement(ElementName = "dc_flag")]
        public string Dc_flag { get; set; }
        [XmlElement(ElementName = "description")]
        public string Description { get; set; }
        /// <summary>
        /// Dim_1 to Dim_7 and Att_1_id to Att_7_id are separate string properties, each bound to
        /// its own numbered element.
        /// </summary>
        [XmlElement(ElementName = "dim_1")]
        public string Dim_1 { get; set; }
        [XmlElement(ElementName = "dim_2")]
        public string Dim_2 { get; set; }
        [XmlElement(ElementName = "dim_3")]
        public string Dim_3 { get; set; }
        [XmlElement(ElementName = "dim_4")]
        public string Dim_4 { get; set; }
        [XmlElement(ElementName = "dim_5")]
        public string Dim_5 { get; set; }
        [XmlElement(ElementName = "dim_6")]
        public string Dim_6 { get; set; }
        [XmlElement(ElementName = "dim_7")]
        public string Dim_7 { get; set; }
        [XmlElement(ElementName = "ext_arch_ref")]
        public string Ext_arch_ref { get; set; }
        [XmlElement(ElementName = "ext_inv_ref")]
        public string Ext_inv_ref { get; set; }
        /// <summary>
        /// Last_update is a DateTime here, whereas every other record type keeps last_update as a
        /// string, so an invoice with unparseable last_update text fails to load.
        /// </summary>
        [XmlElement(ElementName = "last_update")]
        public DateTime Last_update { get; set; }
        [XmlElement(ElementName = "order_id")]
        public string Order_id { get; set; }
        [XmlElement(ElementName = "sequence_no")]
        public string Sequence_no { get; set; }
        [XmlElement(ElementName = "status")]
        public string Status { get; set; }
        [XmlElement(ElementName = "tax_code")]
        public string Tax_code { get; set; }
        [XmlElement(ElementName = "trans_date")]
        public DateTime Trans_date { get; set; }
        [XmlElement(ElementName = "trans_id")]
        public string Trans_id { get; set; }
        [XmlElement(ElementName = "type")]
        public string Type { get; set; }
        [XmlElement(ElementName = "user_id")]
        public string User_id { get; set; }
        [XmlElement(ElementName = "value_2")]
        public string Value_2 { get; set; }
        [XmlElement(ElementName = "value_3")]
        public string Value_3 { get; set; }
        [XmlElement(ElementName = "voucher_date")]
        public DateTime Voucher_date { get; set; }
        /// <summary>
        /// Voucher_no holds the raw element text as a string; the MapTo names int_documentno and
        /// passes true.
        /// </summary>
        [XmlElement(ElementName = "voucher_no")]
        [MapTo("int_documentno", true)]
        public string Voucher_no { get; set; }
        [XmlElement(ElementName = "voucher_type")]
        public string Voucher_type { get; set; }
    }
}
