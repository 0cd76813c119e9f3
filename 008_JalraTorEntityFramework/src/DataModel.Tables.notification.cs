/*
 * Plain row for a notification tied to a salesman and a resource by nullable integer ids, with
 * typed DateTime values for its date and acknowledgement.
 */
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
namespace JalraTor.EntityFramework
{
    public class notification
    {
        public int id { get; set; } // id (Primary key)
        public int? int_type { get; set; } // int_type
        public int? int_salesman { get; set; } // int_salesman
        public int? int_resource { get; set; } // int_resource
        public System.DateTime? time_date { get; set; } // time_date
        /// <summary>
        /// Nullable, so a row can exist without this time being set.
        /// </summary>
        public System.DateTime? time_acknowledged { get; set; } // time_acknowledged
        public string str_text { get; set; } // str_text (length: 256)
    }
}
