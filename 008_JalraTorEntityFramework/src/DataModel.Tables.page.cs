/*
 * Plain row for a page belonging to a document, with both HTML and plain-text content, an owning
 * salesman id, an optional parent page id, and two short access strings for reading and writing.
 */
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
namespace JalraTor.EntityFramework
{
    public class page
    {
        public int id { get; set; } // id (Primary key)
        public int? int_document { get; set; } // int_document
        public string str_name { get; set; } // str_name (length: 45)
        public string str_htmlcontent { get; set; } // str_htmlcontent
        public string str_plaincontent { get; set; } // str_plaincontent
        public System.DateTime? time_created { get; set; } // time_created
        public System.DateTime? time_modified { get; set; } // time_modified
        public int? int_salesman { get; set; } // int_salesman
        public int? int_parent { get; set; } // int_Parent
        /// <summary>
        /// Both access strings are noted as at most 32 characters, but no attribute in this class
        /// enforces that limit.
        /// </summary>
        public string str_access_read { get; set; } // str_access_read (length: 32)
        public string str_access_write { get; set; } // str_access_write (length: 32)
        public int? int_deleted { get; set; } // int_deleted
    }
}
