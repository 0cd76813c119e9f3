using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
namespace JalraTor.EntityFramework
{
    /// <summary>
    /// Generic link between two objects, named by strings rather than typed keys.
    /// </summary>
    public class object_link
    {
        public int id { get; set; } // id (Primary key)
        /// <summary>
        /// Both ends are strings of at most 45 characters, so ids stored here must be turned into
        /// text and parsed back by callers.
        /// </summary>
        public string str_left { get; set; } // str_left (length: 45)
        public string str_right { get; set; } // str_right (length: 45)
        /// <summary>
        /// Nullable int flag; callers define which values reverse the link.
        /// </summary>
        public int? int_invert { get; set; } // int_invert
        public string str_rightfield { get; set; } // str_rightfield (length: 45)
        public string str_lefttable { get; set; } // str_lefttable (length: 45)
        public decimal? dec_quantity { get; set; } // dec_quantity
    }
}
