using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
namespace JalraTor.EntityFramework
{
    /// <summary>
    /// Project row identified by the int_project0/1/2 triple. It holds address, invoice, location
    /// and custom fields.
    /// </summary>
    public class project
    {
        public int id { get; set; } // id (Primary key)
        public int? int_project0 { get; set; } // int_project0
        public int? int_project1 { get; set; } // int_project1
        public int? int_project2 { get; set; } // int_project2
        public int? int_company { get; set; } // int_company
        public string str_jobtype { get; set; } // str_jobtype (length: 45)
        public int? int_custom1 { get; set; } // int_custom1
        public string str_workingsite { get; set; } // str_workingsite (length: 45)
        public string str_assigner { get; set; } // str_assigner (length: 45)
        public string str_comment { get; set; } // str_comment
        public string str_invoiceno { get; set; } // str_invoiceno (length: 45)
        public int? int_status { get; set; } // int_status
        /// <summary>
        /// time_start is a DateTime but time_end is text of at most 16 characters, so the two
        /// cannot be compared directly.
        /// </summary>
        public System.DateTime? time_start { get; set; } // time_start
        public string time_end { get; set; } // time_end (length: 16)
        public System.DateTime? time_created { get; set; } // time_created
        public System.DateTime? time_modified { get; set; } // time_modified
        public string str_corporateno { get; set; } // str_corporateno (length: 12)
        public string str_invoicemarking { get; set; } // str_invoicemarking (length: 45)
        public string str_invoice_name { get; set; } // str_invoice_name (length: 45)
        public string str_invoice_address1 { get; set; } // str_invoice_address1 (length: 45)
        public string str_invoice_address2 { get; set; } // str_invoice_address2 (length: 45)
        public string str_invoice_postcode { get; set; } // str_invoice_postcode (length: 45)
        public string str_invoice_city { get; set; } // str_invoice_city (length: 45)
        public string str_invoice_phone { get; set; } // str_invoice_phone (length: 45)
        public string str_invoice_mobile { get; set; } // str_invoice_mobile (length: 45)
        public string str_invoice_fax { get; set; } // str_invoice_fax (length: 45)
        public string str_invoice_email { get; set; } // str_invoice_email (length: 45)
        public string str_no { get; set; } // str_no (length: 20)
        public string str_notes { get; set; } // str_notes (length: 4000)
        public int? int_debitmethod { get; set; } // int_debitmethod
        public int? int_price { get; set; } // int_price
        public string str_pricelist { get; set; } // str_pricelist (length: 45)
        public string str_invoicetext { get; set; } // str_invoicetext
        public string str_buyername { get; set; } // str_buyername (length: 45)
        public string str_buyerphone { get; set; } // str_buyerphone (length: 45)
        public int? int_office { get; set; } // int_office
        public string str_city { get; set; } // str_city (length: 45)
        public int? int_manager { get; set; } // int_manager
        public string str_buyeremail { get; set; } // str_buyeremail (length: 45)
        public string str_freetextsearch { get; set; } // str_freetextsearch
        /// <summary>
        /// Position fields are nullable decimals with no range checking here.
        /// </summary>
        public decimal? dec_latitude { get; set; } // dec_latitude
        public decimal? dec_longitude { get; set; } // dec_longitude
        public System.DateTime? time_timestamp { get; set; } // time_timestamp
        public decimal? dec_heading { get; set; } // dec_heading
        public decimal? dec_speed { get; set; } // dec_speed
        public System.DateTime? time_received { get; set; } // time_received
        /// <summary>
        /// Named dec_ but typed int?, so accuracy values are whole numbers.
        /// </summary>
        public int? dec_accuracy { get; set; } // dec_accuracy
        /// <summary>
        /// Named int_ but typed decimal?, so the percentage can hold fractions.
        /// </summary>
        public decimal? int_supplierinvoicechargepercent { get; set; } // int_supplierinvoicechargepercent
        /// <summary>
        /// Cap is an int; a decimal charge computed from the percent must be compared against it.
        /// </summary>
        public int? int_maxsupplierinvoicecharge { get; set; } // int_maxsupplierinvoicecharge
        public string str_xmlcode { get; set; } // str_xmlcode
        public decimal? dec_temperature { get; set; } // dec_temperature
        /// <summary>
        /// No time_status3 exists, so not every status number has a timestamp column here.
        /// </summary>
        public System.DateTime? time_status1 { get; set; } // time_status1
        public System.DateTime? time_status2 { get; set; } // time_status2
        public System.DateTime? time_status4 { get; set; } // time_status4
        public System.DateTime? time_status5 { get; set; } // time_status5
        public System.DateTime? time_status6 { get; set; } // time_status6
        public int? int_custom2 { get; set; } // int_custom2
        public int? int_custom3 { get; set; } // int_custom3
        public int? int_custom4 { get; set; } // int_custom4
        public int? int_custom5 { get; set; } // int_custom5
        public int? int_custom6 { get; set; } // int_custom6
        public int? int_custom7 { get; set; } // int_custom7
        public int? int_custom8 { get; set; } // int_custom8
        public int? int_custom9 { get; set; } // int_custom9
        public string str_customtext1 { get; set; } // str_customtext1 (length: 45)
        public string str_customtext2 { get; set; } // str_customtext2 (length: 45)
        public string str_customtext3 { get; set; } // str_customtext3 (length: 45)
        public string str_customtext4 { get; set; } // str_customtext4 (length: 45)
        public string str_customtext5 { get; set; } // str_customtext5 (length: 45)
        public string str_customtext6 { get; set; } // str_customtext6 (length: 45)
        public string str_customtext7 { get; set; } // str_customtext7 (length: 45)
        public string str_customtext8 { get; set; } // str_customtext8 (length: 45)
        public string str_customtext9 { get; set; } // str_customtext9 (length: 45)
        public string str_project { get; set; } // str_project (length: 45)
        /// <summary>
        /// Nullable int flags.
        /// </summary>
        public int? int_terminatedwithoutfinalinvoice { get; set; } // int_terminatedwithoutfinalinvoice
        public int? int_reopenedbysupplierinvoice { get; set; } // int_reopenedbysupplierinvoice
    }
}
