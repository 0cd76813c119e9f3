/*
 * Plain row for a manually entered preinvoice line on a work order: article number and name,
 * quantity, unit, sale and buy prices, discount, project ids and supplier. Imported article number
 * and name sit beside the entered ones. The timestamps and start/end times are nullable DateTime
 * values, while time_date stays text.
 */
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
namespace JalraTor.EntityFramework
{
    public class preinvoice_line_manual
    {
        public int id { get; set; } // id (Primary key)
        public int? int_workorder { get; set; } // int_workorder
        /// <summary>
        /// Text of at most 10 characters, unlike the DateTime time_start and time_end below, so
        /// callers must format and parse this date themselves.
        /// </summary>
        public string time_date { get; set; } // time_date (length: 10)
        public string str_article_no { get; set; } // str_article_no (Primary key) (length: 20)
        public string str_name { get; set; } // str_name (length: 45)
        public decimal? dec_quantity { get; set; } // dec_quantity
        /// <summary>
        /// The unit is held both as this nullable integer and as the text of up to 6 characters
        /// below; these are separate columns, and nothing in this class keeps them consistent.
        /// </summary>
        public int? int_unit { get; set; } // int_unit
        public string str_unit { get; set; } // str_unit (length: 6)
        public decimal? dec_price { get; set; } // dec_price
        public decimal? dec_pricebuy { get; set; } // dec_pricebuy
        public int? int_producttype { get; set; } // int_producttype
        public System.DateTime? time_created { get; set; } // time_created
        public System.DateTime? time_modified { get; set; } // time_modified
        public string str_imported_articleno { get; set; } // str_imported_articleno (length: 20)
        public string str_imported_name { get; set; } // str_imported_name (length: 100)
        public int? int_nocost { get; set; } // int_nocost
        public int? int_summaryextra { get; set; } // int_summaryextra
        /// <summary>
        /// Nullable decimal kept separate from dec_price, so null means no discount value was
        /// stored, which is different from a stored zero.
        /// </summary>
        public decimal? dec_discount { get; set; } // dec_discount
        public int? int_calculus { get; set; } // int_calculus
        public int? int_project0 { get; set; } // int_project0
        public int? int_project1 { get; set; } // int_project1
        public int? int_project2 { get; set; } // int_project2
        public int? int_supplier { get; set; } // int_supplier
        public int? int_imported_edinote { get; set; } // int_imported_edinote
        public int? int_flags { get; set; } // int_flags
        public int? int_exclude { get; set; } // int_exclude
        public int? int_salesman { get; set; } // int_salesman
        public System.DateTime? time_start { get; set; } // time_start
        public System.DateTime? time_end { get; set; } // time_end
        public int? int_nodate { get; set; } // int_nodate
    }
}
