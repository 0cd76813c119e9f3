/*
 * Plain row for one step of a postprocess, linked by int_postprocess and ordered by int_sort,
 * naming an operation, an operand and a target as nullable integers plus a short text parameter.
 */
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
namespace JalraTor.EntityFramework
{
    public class postprocess_line
    {
        public int id { get; set; } // id (Primary key)
        public int? int_postprocess { get; set; } // int_postprocess
        public int? int_operation { get; set; } // int_operation
        public int? int_operand { get; set; } // int_operand
        public int? int_target { get; set; } // int_target
        /// <summary>
        /// At most 32 characters according to the column note.
        /// </summary>
        public string str_parameter { get; set; } // str_parameter (length: 32)
        public int? int_sort { get; set; } // int_sort
        public System.DateTime? time_created { get; set; } // time_created
        public System.DateTime? time_modified { get; set; } // time_modified
        public int? int_sessionid { get; set; } // int_sessionid
    }
}
