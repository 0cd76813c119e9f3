/*
 * Plain row for one element on a paper, tied to it by the nullable int_paper id and ordered among
 * the paper's other elements by int_sort.
 */
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
namespace JalraTor.EntityFramework
{
    public class paper_element
    {
        public int id { get; set; } // id (Primary key)
        public string str_paper_element { get; set; } // str_paper_element (length: 64)
        public System.DateTime? time_created { get; set; } // time_created
        public System.DateTime? time_modified { get; set; } // time_modified
        public int? int_sessionid { get; set; } // int_sessionid
        public int? int_paper { get; set; } // int_paper
        public int? int_sort { get; set; } // int_sort
        /// <summary>
        /// Text of up to 128 characters; paper_element_attribute rows refer to this row by its
        /// integer id, not by this value.
        /// </summary>
        public string str_hashid { get; set; } // str_hashid (length: 128)
    }
}
