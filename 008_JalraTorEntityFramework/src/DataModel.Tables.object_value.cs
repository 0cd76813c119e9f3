/*
 * Plain row for one value under a property, referenced by int_property and optionally by another
 * row through int_parent. It carries display data: a name, a CSS class, an icon, a sort order, and
 * free-form parameter, access and XML text.
 */
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
namespace JalraTor.EntityFramework
{
    public class object_value
    {
        public int id { get; set; } // id (Primary key)
        public int? int_property { get; set; } // int_property
        public int? int_no { get; set; } // int_no
        public string str_name { get; set; } // str_name (length: 45)
        public string str_cssclass { get; set; } // str_cssclass (length: 45)
        public int? int_sort { get; set; } // int_sort
        /// <summary>
        /// Nullable, so a row need not have a parent.
        /// </summary>
        public int? int_parent { get; set; } // int_parent
        public string str_parameter { get; set; } // str_parameter
        public string str_access { get; set; } // str_access
        public System.DateTime? time_created { get; set; } // time_created
        public System.DateTime? time_modified { get; set; } // time_modified
        public string str_icon { get; set; } // str_icon (length: 45)
        public string str_xmldata { get; set; } // str_xmldata
    }
}
