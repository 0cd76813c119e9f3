using System;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
namespace JalraTor.EntityFramework
{
    /// <summary>
    /// Invoice draft row. Its invoice address fields are copies held on the draft itself, separate
    /// from project.
    /// </summary>
    public class preinvoice
    {
        public int id { get; set; } // id (Primary key)
        /// <summary>
        /// The project0/1/2 triple appears the same way on project, preinvoice_group,
        /// preinvoice_line_manual and projectgroup_project.
        /// </summary>
        public int? int_project0 { get; set; } // int_project0
        public int? int_project1 { get; set; } // int_project1
        public int? int_project2 { get; set; } // int_project2
        public int? int_salesman { get; set; } // int_salesman
        public string str_assigner { get; set; } // str_assigner (length: 45)
        public string str_invoice_name { get; set; } // str_invoice_name (length: 45)
        public string str_invoicemarking { get; set; } // str_invoicemarking (length: 45)
        public string str_invoice_address1 { get; set; } // str_invoice_address1 (length: 45)
        public string str_invoice_address2 { get; set; } // str_invoice_address2 (length: 45)
        public string str_invoice_postcode { get; set; } // str_invoice_postcode (length: 45)
        public string str_invoice_city { get; set; } // str_invoice_city (length: 45)
        public string str_invoicetext { get; set; } // str_invoicetext
        public int? int_status { get; set; } // int_status
        public int? int_type { get; set; } // int_type
        /// <summary>
        /// Start and end are text of up to 20 characters, not DateTime, so range checks compare
        /// strings.
        /// </summary>
        public string time_start { get; set; } // time_start (length: 20)
        public string time_end { get; set; } // time_end (length: 20)
        public int? int_debitmethod { get; set; } // int_debitmethod
        public int? int_price { get; set; } // int_price
        /// <summary>
        /// Parent draft id; nothing here prevents cycles.
        /// </summary>
        public int? int_preinvoice_parent { get; set; } // int_preinvoice_parent
        public string str_no { get; set; } // str_no (length: 20)
        public System.DateTime? time_created { get; set; } // time_created
        public System.DateTime? time_modified { get; set; } // time_modified
        public string str_pricelist { get; set; } // str_pricelist (length: 45)
        public int? int_documentno { get; set; } // int_documentno
        public int? int_buildservice { get; set; } // int_buildservice
        public int? int_layout { get; set; } // int_layout
        /// <summary>
        /// Export error text up to 4000 characters.
        /// </summary>
        public string str_exporterror { get; set; } // str_exporterror (length: 4000)
        /// <summary>
        /// A stored total; nothing in this class recalculates it from the lines.
        /// </summary>
        public decimal? dec_totalsum { get; set; } // dec_totalsum
        /// <summary>
        /// Corporate number limited to 12 characters, the same as on project.
        /// </summary>
        public string str_corporateno { get; set; } // str_corporateno (length: 12)
        public int? int_nextattester { get; set; } // int_nextattester
        /// <summary>
        /// Nullable Guid; this class does not generate it.
        /// </summary>
        public Guid? guid_id { get; set; } // guid_id
        public int? int_layoutflags { get; set; } // int_layoutflags
        public string str_project { get; set; } // str_project (length: 45)
        public string str_invoice_phone { get; set; } // str_invoice_phone (length: 45)
        public string str_invoice_mobile { get; set; } // str_invoice_mobile (length: 45)
        public string str_invoice_fax { get; set; } // str_invoice_fax (length: 45)
        public string str_invoice_email { get; set; } // str_invoice_email (length: 45)
    }
}
