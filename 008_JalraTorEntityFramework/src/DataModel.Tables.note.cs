/*
 * Plain row for a note with get/set properties and no logic; every column except the integer id is
 * nullable or a reference type.
 */
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
namespace JalraTor.EntityFramework
{
    public class note
    {
        public int id { get; set; } // id (Primary key)
        public int? int_tab { get; set; } // int_tab
        public int? int_client { get; set; } // int_client
        /// <summary>
        /// This date is text of at most 14 characters, not a DateTime, so whatever writes and reads
        /// it must agree on one format.
        /// </summary>
        public string time_date { get; set; } // time_date (length: 14)
        public int? int_status { get; set; } // int_status
        public int? int_deleted { get; set; } // int_deleted
        public string str_content { get; set; } // str_content
        public int? int_index { get; set; } // int_index
        public string str_monthdate { get; set; } // str_monthdate (length: 45)
        public int? int_nextattester { get; set; } // int_nextattester
    }
}
