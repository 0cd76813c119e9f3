/*
 * Plain row naming a group of projects under optional int_project0 and int_project1 ids;
 * projectgroup_project rows refer to it through int_projectgroup.
 */
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
namespace JalraTor.EntityFramework
{
    public class projectgroup
    {
        public int id { get; set; } // id (Primary key)
        public int? int_project0 { get; set; } // int_project0
        public int? int_project1 { get; set; } // int_project1
        public string str_name { get; set; } // str_name (length: 45)
        public System.DateTime? time_created { get; set; } // time_created
        public System.DateTime? time_modified { get; set; } // time_modified
        /// <summary>
        /// Nullable int, so a missing value is distinct from 0.
        /// </summary>
        public int? int_deleted { get; set; } // int_deleted
    }
}
