using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
namespace JalraTor.EntityFramework
{
    /// <summary>
    /// Assigns a salesman to a workorder on a day.
    /// </summary>
    public class planning_salesman
    {
        public int id { get; set; } // id (Primary key)
        public int? int_salesman { get; set; } // int_salesman
        public int? int_workorder { get; set; } // int_workorder
        public int? int_priority { get; set; } // int_priority
        /// <summary>
        /// The date is text of at most 10 characters and part of the key along with id, so it
        /// compares as a string.
        /// </summary>
        public string time_date { get; set; } // time_date (Primary key) (length: 10)
        public System.DateTime? time_created { get; set; } // time_created
        public System.DateTime? time_modified { get; set; } // time_modified
        public int? int_responsible { get; set; } // int_responsible
        public int? int_longtime { get; set; } // int_longtime
        /// <summary>
        /// Nullable int deletion flag; callers must filter on it.
        /// </summary>
        public int? int_deleted { get; set; } // int_deleted
        /// <summary>
        /// Comment of up to 1024 characters.
        /// </summary>
        public string str_comment { get; set; } // str_comment (length: 1024)
    }
}
