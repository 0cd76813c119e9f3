/*
 * Read shape that mirrors the preinvoice columns, adding time_invoiced and int_exportstatus and
 * leaving out guid_id. Unlike the table classes, none of its column notes mark a primary key or a
 * length, so limits must be checked against preinvoice. It has only get/set properties and no
 * logic, and most values are nullable, so every consumer must handle missing values.
 */
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
namespace JalraTor.EntityFramework
{
    public class preinvoiceview
    {
        public int id { get; set; } // id
        public int? int_project0 { get; set; } // int_project0
        public int? int_project1 { get; set; } // int_project1
        public int? int_project2 { get; set; } // int_project2
        public int? int_salesman { get; set; } // int_salesman
        public string str_assigner { get; set; } // str_assigner
        public string str_invoice_name { get; set; } // str_invoice_name
        public string str_invoicemarking { get; set; } // str_invoicemarking
        public string str_invoice_address1 { get; set; } // str_invoice_address1
        public string str_invoice_address2 { get; set; } // str_invoice_address2
        public string str_invoice_postcode { get; set; } // str_invoice_postcode
        public string str_invoice_city { get; set; } // str_invoice_city
        public string str_invoicetext { get; set; } // str_invoicetext
        public int? int_documentno { get; set; } // int_documentno
        public int? int_status { get; set; } // int_status
        public int? int_type { get; set; } // int_type
        public string time_start { get; set; } // time_start
        public string time_end { get; set; } // time_end
        public int? int_debitmethod { get; set; } // int_debitmethod
        public int? int_price { get; set; } // int_price
        public int? int_preinvoice_parent { get; set; } // int_preinvoice_parent
        public string str_no { get; set; } // str_no
        public System.DateTime? time_created { get; set; } // time_created
        public System.DateTime? time_modified { get; set; } // time_modified
        public string str_pricelist { get; set; } // str_pricelist
        public string str_project { get; set; } // str_project
        /// <summary>
        /// Invoiced time is text, like time_start and time_end, and not a DateTime, so ordering by
        /// it in C# compares strings character by character.
        /// </summary>
        public string time_invoiced { get; set; } // time_invoiced
        public int? int_buildservice { get; set; } // int_buildservice
        public int? int_layout { get; set; } // int_layout
        public string str_exporterror { get; set; } // str_exporterror
        /// <summary>
        /// A plain int, unlike the nullable fields around it, so an instance created in code holds
        /// 0 here until it is assigned.
        /// </summary>
        public int int_exportstatus { get; set; } // int_exportstatus
        /// <summary>
        /// A nullable decimal total, where null and zero are distinct values that readers must tell
        /// apart.
        /// </summary>
        public decimal? dec_totalsum { get; set; } // dec_totalsum
        public string str_corporateno { get; set; } // str_corporateno
        public int? int_nextattester { get; set; } // int_nextattester
        public int? int_layoutflags { get; set; } // int_layoutflags
        public string str_invoice_phone { get; set; } // str_invoice_phone
        public string str_invoice_mobile { get; set; } // str_invoice_mobile
        public string str_invoice_fax { get; set; } // str_invoice_fax
        public string str_invoice_email { get; set; } // str_invoice_email
    }
}
