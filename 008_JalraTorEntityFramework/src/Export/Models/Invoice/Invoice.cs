/*
 * Describes the XML shape of an invoice and its rows for XmlSerializer. Repeated row and
 * int_timereport elements map straight into lists, with no wrapper element. Row amounts are
 * carried as raw text and parsed only when read through companion properties, so a badly formatted
 * number fails when it is used rather than while deserializing.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Xml.Serialization;

namespace JalraTor.EntityFramework.Export.Models.Invoice
{
    /// <summary>
    /// XmlRoot applies only when a Row is serialized on its own; inside an Invoice the element name
    /// comes from the row list's XmlElement.
    /// </summary>
    [XmlRoot(ElementName = "row")]
    public class Row
    {
        [XmlElement(ElementName = "str_type_of_row")]
        public string Str_type_of_row { get; set; }
        [XmlElement(ElementName = "str_name")]
        public string Str_name { get; set; }
        [XmlElement(ElementName = "ordertext")]
        public string Ordertext { get; set; }
        [XmlElement(ElementName = "str_imported_articleno")]
        public string Str_imported_articleno { get; set; }
        /// <summary>
        /// Kept as a string so the serializer accepts any text; Dec_quantity parses it on demand.
        /// </summary>
        [XmlElement(ElementName = "dec_quantity")]
        public string Dec_quantityAsString { get; set; }
        [XmlIgnore]
        public decimal? Dec_quantity
        {
            get
            {
              // A missing or empty element reads as null rather than zero.
              if (string.IsNullOrEmpty(Dec_quantityAsString)) return null;
                
                decimal result;
                // Parsing uses the current culture with NumberStyles.Any, so "1,5" reads as 1.5
                // where the comma is the decimal separator but as 15 where the comma groups
                // thousands.
                if (!decimal.TryParse(Dec_quantityAsString, System.Globalization.NumberStyles.Any, System.Globalization.CultureInfo.CurrentCulture, out result))
                {
                    // Text that does not parse throws, with the property name as the message,
                    // instead of yielding null.
                    throw new ArgumentException("Dec_quantity");
                }
                return result;
            }
        }
        [XmlElement(ElementName = "str_unit")]
        public string Str_unit { get; set; }
        [XmlElement(ElementName = "dec_price")]
        public string Dec_priceAsString { get; set; }
        [XmlIgnore]
        public decimal? Dec_price
        {
            get
            {
                if (string.IsNullOrEmpty(Dec_priceAsString)) return null;
                decimal result;
                if (!decimal.TryParse(Dec_priceAsString, System.Globalization.NumberStyles.Any, System.Globalization.CultureInfo.CurrentCulture, out result))
                {
                    throw new ArgumentException("Dec_price");
                }
                return result;
            }
        }

        [XmlElement(ElementName = "dec_pricesum")]
        public string Dec_pricesumAsString { get; set; }

        [XmlIgnore]
        public decimal? Dec_pricesum
        {
            get
            {
                if (string.IsNullOrEmpty(Dec_pricesumAsString)) return null;
                decimal result;
                if (!decimal.TryParse(Dec_pricesumAsString, System.Globalization.NumberStyles.Any, System.Globalization.CultureInfo.CurrentCulture, out result))
                {
                    throw new ArgumentException("Dec_pricesum");
                }
                return result;
            }
        }
        [XmlElement(ElementName = "int_workorder")]
        public int? Int_workorder { get; set; }
        /// <summary>
        /// Unlike the string-backed amounts, this decimal is parsed by the serializer itself, in
        /// XML's culture-independent number format.
        /// </summary>
        [XmlElement(ElementName = "dec_discount")]
        public decimal? Dec_discount { get; set; }
    }

    /// <summary>
    /// Invoice has no XmlRoot, so as a document root its element is named after the class.
    /// </summary>
    public class Invoice
    {
        [XmlElement(ElementName = "str_type_of_invoice")]
        public string Str_type_of_invoice { get; set; }
        [XmlElement(ElementName = "str_assigner")]
        public string Str_assigner { get; set; }
        [XmlElement(ElementName = "str_invoice_address1")]
        public string Str_invoice_address1 { get; set; }
        [XmlElement(ElementName = "str_invoice_address2")]
        public string Str_invoice_address2 { get; set; }
        [XmlElement(ElementName = "str_invoice_postcode")]
        public string Str_invoice_postcode { get; set; }
        [XmlElement(ElementName = "str_invoice_city")]
        public string Str_invoice_city { get; set; }
        [XmlElement(ElementName = "str_invoice_name")]
        public string Str_invoice_name { get; set; }
        [XmlElement(ElementName = "str_invoicemarking")]
        public string Str_invoicemarking { get; set; }
        /// <summary>
        /// Non-nullable ints read as 0 when their element is absent.
        /// </summary>
        [XmlElement(ElementName = "int_manager")]
        public int Int_manager { get; set; }
        [XmlElement(ElementName = "str_manager")]
        public string Str_manager { get; set; }
        [XmlElement(ElementName = "int_buildservice")]
        public int Int_buildservice { get; set; }
        [XmlElement(ElementName = "str_no")]
        public string Str_no { get; set; }
        [XmlElement(ElementName = "str_project")]
        public string Str_project { get; set; }
        [XmlElement(ElementName = "str_pricelist")]
        public string Str_pricelist { get; set; }
        [XmlElement(ElementName = "str_workingsite")]
        public string Str_workingsite { get; set; }
        [XmlElement(ElementName = "str_city")]
        public string Str_city { get; set; }
        [XmlElement(ElementName = "str_invoicetext")]
        public string Str_invoicetext { get; set; }
        [XmlElement(ElementName = "str_ordertext")]
        public string Str_ordertext { get; set; }
        [XmlElement(ElementName = "str_salesman")]
        public string Str_salesman { get; set; }
        /// <summary>
        /// The date stays as text; nothing here parses or checks its format.
        /// </summary>
        [XmlElement(ElementName = "time_date")]
        public string Time_date { get; set; }
        [XmlElement(ElementName = "str_profitcentre")]
        public string Str_profitcentre { get; set; }
        [XmlElement(ElementName = "str_paycond")]
        public string Str_paycond { get; set; }
        [XmlElement(ElementName = "str_electronic_reference")]
        public string Str_electronic_reference { get; set; }
        [XmlElement(ElementName = "int_office")]
        public int Int_office { get; set; }
        [XmlElement(ElementName = "str_project_custom3_xmldata")]
        public string Str_project_custom3_xmldata { get; set; }
        /// <summary>
        /// Each int_timereport element becomes one string entry, kept unparsed.
        /// </summary>
        [XmlElement(ElementName = "int_timereport")]
        public List<string> Int_timereport { get; set; }
        [XmlElement(ElementName = "row")]
        public List<Row> Row { get; set; }
    }
}
