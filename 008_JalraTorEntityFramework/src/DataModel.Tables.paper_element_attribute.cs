/*
 * Plain name/value pair attached to a paper element through the nullable int_paper_element id;
 * names are up to 64 characters and values up to 128, with created and modified timestamps.
 */
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
namespace JalraTor.EntityFramework
{
    public class paper_element_attribute
    {
        public int id { get; set; } // id (Primary key)
        public int? int_paper_element { get; set; } // int_paper_element
        public string str_name { get; set; } // str_name (length: 64)
        public string str_value { get; set; } // str_value (length: 128)
        public System.DateTime? time_created { get; set; } // time_created
        public System.DateTime? time_modified { get; set; } // time_modified
    }
}
