/*
 * Plain row placing a vehicle on a work order for a given day, with both linked by nullable
 * integer ids.
 */
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
namespace JalraTor.EntityFramework
{
    public class planning_vehicle
    {
        public int id { get; set; } // id (Primary key)
        public int? int_vehicle { get; set; } // int_vehicle
        public int? int_workorder { get; set; } // int_workorder
        /// <summary>
        /// A string of at most 10 characters that is marked as part of the key together with id, so
        /// each day must be written in one consistent text form.
        /// </summary>
        public string time_date { get; set; } // time_date (Primary key) (length: 10)
        public System.DateTime? time_created { get; set; } // time_created
        public System.DateTime? time_modified { get; set; } // time_modified
        public int? int_longtime { get; set; } // int_longtime
        public int? int_deleted { get; set; } // int_deleted
    }
}
