/*
 * Describes the XML shape of a time report and its rows for XmlSerializer, in the same style as
 * the invoice export models. Most fields, including many int_ and time_ ones, are kept as raw
 * strings and never parsed here. Row quantity and prices are strings exposed through parsing
 * properties that, unlike the invoice versions, return a plain decimal and so throw on a missing
 * or empty value instead of returning null. Only a few fields are typed numbers, which the
 * serializer converts itself.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Xml.Serialization;

namespace JalraTor.EntityFramework.Export.Models.Timereport
{
    /// <summary>
    /// Shares the "row" root name with the invoice row type; only their namespaces keep the two
    /// apart.
    /// </summary>
    [XmlRoot(ElementName = "row")]
    public class Row
    {
        [XmlElement(ElementName = "id")]
        public string Id { get; set; }
        [XmlElement(ElementName = "int_timereport")]
        public string Int_timereport { get; set; }
        [XmlElement(ElementName = "int_line_no")]
        public string Int_line_no { get; set; }
        [XmlElement(ElementName = "str_article_no")]
        public string Str_article_no { get; set; }
        [XmlElement(ElementName = "str_name")]
        public string Str_name { get; set; }
        /// <summary>
        /// Raw text for the quantity; read the number through Dec_quantity.
        /// </summary>
        [XmlElement(ElementName = "dec_quantity")]
        public string Dec_quantityAsString { get; set; }
        /// <summary>
        /// Parsed with the current culture, so "1.000" is one thousand where the dot groups digits
        /// and one where it is the decimal mark.
        /// </summary>
        [XmlIgnore]
        public decimal Dec_quantity
        {
            get
            {
                decimal result;
                // With no empty check, a missing element leaves the string null, TryParse fails
                // and the exception below is thrown.
                if (!decimal.TryParse(Dec_quantityAsString, System.Globalization.NumberStyles.Any, System.Globalization.CultureInfo.CurrentCulture, out result))
                {
                    // The message is the property name, which shows which field failed.
                    throw new ArgumentException("Dec_quantity");
                }
                return result;
            }
        }
        /// <summary>
        /// Typed as int, so the serializer parses it and a missing element reads as 0.
        /// </summary>
        [XmlElement(ElementName = "int_unit")]
        public int Int_unit { get; set; }
        [XmlElement(ElementName = "str_unit")]
        public string Str_unit { get; set; }
        [XmlElement(ElementName = "dec_price")]
        public string Dec_priceAsString { get; set; }
        /// <summary>
        /// Same rules as Dec_quantity: missing, empty or unparsable text throws.
        /// </summary>
        [XmlIgnore]
        public decimal Dec_price
        {
            get
            {
                decimal result;
                if (!decimal.TryParse(Dec_priceAsString, System.Globalization.NumberStyles.Any, System.Globalization.CultureInfo.CurrentCulture, out result))
                {
                    throw new ArgumentException("Dec_price");
                }
                return result;
            }
        }

        [XmlElement(ElementName = "dec_pricebuy")]
        public string Dec_pricebuyAsString { get; set; }
        /// <summary>
        /// Parsed the same strict way as Dec_quantity.
        /// </summary>
        [XmlIgnore]
        public decimal Dec_pricebuy
        {
            get
            {
                decimal result;
                if (!decimal.TryParse(Dec_pricebuyAsString, System.Globalization.NumberStyles.Any, System.Globalization.CultureInfo.CurrentCulture, out result))
                {
                    throw new ArgumentException("Dec_pricebuy");
                }
                return result;
            }
        }
        /// <summary>
        /// This and the other int_ fields of the row are strings, so any text, including empty,
        /// deserializes without error.
        /// </summary>
        [XmlElement(ElementName = "int_producttype")]
        public string Int_producttype { get; set; }
        [XmlElement(ElementName = "int_exclude")]
        public string Int_exclude { get; set; }
        [XmlElement(ElementName = "time_created")]
        public string Time_created { get; set; }
        [XmlElement(ElementName = "time_modified")]
        public string Time_modified { get; set; }
        [XmlElement(ElementName = "str_imported_articleno")]
        public string Str_imported_articleno { get; set; }
        [XmlElement(ElementName = "str_imported_name")]
        public string Str_imported_name { get; set; }
        [XmlElement(ElementName = "int_nocost")]
        public string Int_nocost { get; set; }
        /// <summary>
        /// Kept as a string here, unlike the invoice row's decimal? Dec_discount, and not parsed.
        /// </summary>
        [XmlElement(ElementName = "dec_discount")]
        public string Dec_discount { get; set; }
        /// <summary>
        /// No parsing property covers this value as it does the quantity and prices; callers must
        /// convert it themselves.
        /// </summary>
        [XmlElement(ElementName = "dec_adjustedquantity")]
        public string Dec_adjustedquantity { get; set; }
        [XmlElement(ElementName = "int_adjusted")]
        public string Int_adjusted { get; set; }
        [XmlElement(ElementName = "str_imported_salaryarticleno")]
        public string Str_imported_salaryarticleno { get; set; }
        [XmlElement(ElementName = "int_supplier")]
        public string Int_supplier { get; set; }
        [XmlElement(ElementName = "int_imported_edinote")]
        public string Int_imported_edinote { get; set; }
        [XmlElement(ElementName = "int_flags")]
        public string Int_flags { get; set; }
        [XmlElement(ElementName = "int_vehicle")]
        public string Int_vehicle { get; set; }
        [XmlElement(ElementName = "int_sessionid")]
        public string Int_sessionid { get; set; }
        [XmlElement(ElementName = "int_copyid")]
        public string Int_copyid { get; set; }
        [XmlElement(ElementName = "str_category")]
        public string Str_category { get; set; }
        [XmlElement(ElementName = "str_voucher_account")]
        public string Str_voucher_account { get; set; }
        [XmlElement(ElementName = "str_voucher_counteraccount")]
        public string Str_voucher_counteraccount { get; set; }
    }

    /// <summary>
    /// Has no XmlRoot, so as a document root its element is named after the class.
    /// </summary>
    public class Timereport
    {
        /// <summary>
        /// Id and Int_workorder are ints: an absent element reads as 0, and non-numeric text makes
        /// deserialization fail.
        /// </summary>
        [XmlElement(ElementName = "id")]
        public int Id { get; set; }
        [XmlElement(ElementName = "int_workorder")]
        public int Int_workorder { get; set; }
        /// <summary>
        /// Unlike Int_workorder, this and most int_ fields of the report are strings.
        /// </summary>
        [XmlElement(ElementName = "int_salesman")]
        public string Int_salesman { get; set; }
        [XmlElement(ElementName = "str_description")]
        public string Str_description { get; set; }
        [XmlElement(ElementName = "time_date")]
        public string Time_date { get; set; }
        [XmlElement(ElementName = "int_category")]
        public string Int_category { get; set; }
        /// <summary>
        /// Without IsNullable, a null status is left out when serializing.
        /// </summary>
        [XmlElement(ElementName = "int_status")]
        public int? Int_status { get; set; }
        /// <summary>
        /// IsNullable makes a null previous status serialize as an element marked xsi:nil rather
        /// than being omitted, and such an element reads back as null.
        /// </summary>
        [XmlElement(ElementName = "int_status_previous", IsNullable = true)]
        public int? Int_status_previous { get; set; }
        [XmlElement(ElementName = "time_created")]
        public string Time_created { get; set; }
        [XmlElement(ElementName = "time_modified")]
        public string Time_modified { get; set; }
        [XmlElement(ElementName = "str_comment")]
        public string Str_comment { get; set; }
        [XmlElement(ElementName = "str_other")]
        public string Str_other { get; set; }
        [XmlElement(ElementName = "str_diary")]
        public string Str_diary { get; set; }
        [XmlElement(ElementName = "str_starttime")]
        public string Str_starttime { get; set; }
        [XmlElement(ElementName = "str_endtime")]
        public string Str_endtime { get; set; }
        [XmlElement(ElementName = "int_mobile")]
        public string Int_mobile { get; set; }
        [XmlElement(ElementName = "int_nextattester")]
        public string Int_nextattester { get; set; }
        [XmlElement(ElementName = "str_invoicetext")]
        public string Str_invoicetext { get; set; }
        [XmlElement(ElementName = "time_yearmonth")]
        public string Time_yearmonth { get; set; }
        [XmlElement(ElementName = "int_vehicle")]
        public string Int_vehicle { get; set; }
        /// <summary>
        /// The six time_statusN fields are plain strings; nothing here links them to Int_status.
        /// </summary>
        [XmlElement(ElementName = "time_status0")]
        public string Time_status0 { get; set; }
        [XmlElement(ElementName = "time_status1")]
        public string Time_status1 { get; set; }
        [XmlElement(ElementName = "time_status2")]
        public string Time_status2 { get; set; }
        [XmlElement(ElementName = "time_status3")]
        public string Time_status3 { get; set; }
        [XmlElement(ElementName = "time_status4")]
        public string Time_status4 { get; set; }
        [XmlElement(ElementName = "time_status5")]
        public string Time_status5 { get; set; }
        [XmlElement(ElementName = "int_breakminutes")]
        public string Int_breakminutes { get; set; }
        [XmlElement(ElementName = "int_company")]
        public string Int_company { get; set; }
        [XmlElement(ElementName = "int_office")]
        public string Int_office { get; set; }
        /// <summary>
        /// Str_project and Str_project_previous are free text; no format is applied or checked
        /// here.
        /// </summary>
        [XmlElement(ElementName = "str_project")]
        public string Str_project { get; set; }
        [XmlElement(ElementName = "str_project_previous")]
        public string Str_project_previous { get; set; }
        [XmlElement(ElementName = "int_project1")]
        public string Int_project1 { get; set; }
        [XmlElement(ElementName = "int_ordertype")]
        public string Int_ordertype { get; set; }
        [XmlElement(ElementName = "int_debitmethod")]
        public string Int_debitmethod { get; set; }
        [XmlElement(ElementName = "int_project_debitmethod")]
        public string Int_project_debitmethod { get; set; }
        [XmlElement(ElementName = "str_salesman")]
        public string Str_salesman { get; set; }
        [XmlElement(ElementName = "int_salesman_category")]
        public string Int_salesman_category { get; set; }
        [XmlElement(ElementName = "int_salesman_office")]
        public string Int_salesman_office { get; set; }
        /// <summary>
        /// Each row element becomes one Row, in document order, with no wrapper element.
        /// </summary>
        [XmlElement(ElementName = "row")]
        public List<Row> Row { get; set; }
    }
    
}
