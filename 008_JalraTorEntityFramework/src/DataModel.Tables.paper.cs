/*
 * Plain row for a paper with a name, a description and nullable created and modified timestamps;
 * paper_element rows point back to it through int_paper.
 */
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
namespace JalraTor.EntityFramework
{
    public class paper
    {
        public int id { get; set; } // id (Primary key)
        public string str_name { get; set; } // str_name (length: 45)
        public string str_decription { get; set; } // str_decription (length: 45)
        public System.DateTime? time_created { get; set; } // time_created
        public System.DateTime? time_modified { get; set; } // time_modified
    }
}
