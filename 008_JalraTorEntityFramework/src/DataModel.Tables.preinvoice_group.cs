/*
 * Plain row grouping a work order under a preinvoice with the three project ids, a category and a
 * type; every field except id is nullable.
 */
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
namespace JalraTor.EntityFramework
{
    public class preinvoice_group
    {
        public int id { get; set; } // id (Primary key)
        public int? int_type { get; set; } // int_type
        public int? int_workorder { get; set; } // int_workorder
        public int? int_preinvoice { get; set; } // int_preinvoice
        public int? int_project0 { get; set; } // int_project0
        public int? int_project1 { get; set; } // int_project1
        public int? int_project2 { get; set; } // int_project2
        public int? int_category { get; set; } // int_category
    }
}
