/*
 * Plain row for a named overhead item with a price, placed under an optional parent and company by
 * nullable integer ids and ordered by int_sort.
 */
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
namespace JalraTor.EntityFramework
{
    public class overhead
    {
        public int id { get; set; } // id (Primary key)
        public string str_name { get; set; } // str_name (length: 45)
        public int? int_parent { get; set; } // int_parent
        public int? int_sort { get; set; } // int_sort
        /// <summary>
        /// Nullable decimal; overhead_line rows also carry their own dec_price.
        /// </summary>
        public decimal? dec_price { get; set; } // dec_price
        public int? int_company { get; set; } // int_company
        public int? int_deleted { get; set; } // int_deleted
        public System.DateTime? time_created { get; set; } // time_created
        public System.DateTime? time_modified { get; set; } // time_modified
    }
}
