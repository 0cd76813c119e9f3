/*
 * Plain row holding only an id, a nullable date and created/modified timestamps, all typed as
 * DateTime rather than the string dates used by planning_vehicle.
 */
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
namespace JalraTor.EntityFramework
{
    public class planning_import
    {
        public int id { get; set; } // id (Primary key)
        public System.DateTime? time_date { get; set; } // time_date
        public System.DateTime? time_created { get; set; } // time_created
        public System.DateTime? time_modified { get; set; } // time_modified
    }
}
