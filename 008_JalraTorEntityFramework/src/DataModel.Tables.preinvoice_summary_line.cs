/*
 * Plain row for one summarised invoice line of a work order, carrying article numbers, an invoice
 * quantity, a summary date and an ordering, and optionally pointing back to a
 * preinvoice_line_manual row by its id.
 */
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
namespace JalraTor.EntityFramework
{
    public class preinvoice_summary_line
    {
        public int id { get; set; } // id (Primary key)
        public int? int_workorder { get; set; } // int_workorder
        public int? int_summaryexclude { get; set; } // int_summaryexclude
        public int? int_type { get; set; } // int_type
        public string str_article_no { get; set; } // str_article_no (length: 20)
        public string str_imported_articleno { get; set; } // str_imported_articleno (length: 20)
        public decimal? dec_invoicequantity { get; set; } // dec_invoicequantity
        public System.DateTime? time_summarydate { get; set; } // time_summarydate
        public int? int_summaryextra { get; set; } // int_summaryextra
        public int? int_articleorder { get; set; } // int_articleorder
        /// <summary>
        /// Nullable, so a summary line does not have to come from a manual line.
        /// </summary>
        public int? int_preinvoice_line_manual { get; set; } // int_preinvoice_line_manual
    }
}
