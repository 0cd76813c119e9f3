using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
namespace JalraTor.EntityFramework
{
    /// <summary>
    /// Parameter value bound to a resource and to a table and field named by string.
    /// </summary>
    public class parameter
    {
        public int id { get; set; } // id (Primary key)
        public int? int_resourcetype { get; set; } // int_resourcetype
        public int? int_resource { get; set; } // int_resource
        public string str_table { get; set; } // str_table (length: 45)
        public string str_field { get; set; } // str_field (length: 45)
        /// <summary>
        /// The value is text of at most 45 characters, whatever the target field's type.
        /// </summary>
        public string str_value { get; set; } // str_value (length: 45)
    }
}
