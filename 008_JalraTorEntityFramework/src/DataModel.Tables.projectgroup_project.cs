/*
 * Plain row placing a project, given by its three project ids, into a project group through
 * int_projectgroup, with an int_include value and a session id stored beside it.
 */
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
namespace JalraTor.EntityFramework
{
    public class projectgroup_project
    {
        public int id { get; set; } // id (Primary key)
        public int? int_projectgroup { get; set; } // int_projectgroup
        public int? int_project0 { get; set; } // int_project0
        public int? int_project1 { get; set; } // int_project1
        public int? int_project2 { get; set; } // int_project2
        public int? int_include { get; set; } // int_include
        public int? int_sessionid { get; set; } // int_sessionid
    }
}
