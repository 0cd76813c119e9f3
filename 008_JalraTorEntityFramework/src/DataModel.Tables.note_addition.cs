/*
 * Plain row attaching extra content to a note through the nullable int_note id, classified by the
 * nullable int_type.
 */
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
namespace JalraTor.EntityFramework
{
    public class note_addition
    {
        public int id { get; set; } // id (Primary key)
        public int? int_type { get; set; } // int_type
        public int? int_note { get; set; } // int_note
        public string str_content { get; set; } // str_content
    }
}
