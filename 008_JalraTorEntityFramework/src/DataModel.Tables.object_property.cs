using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
namespace JalraTor.EntityFramework
{
    /// <summary>
    /// Definition of a configurable property bound to a table and field by name.
    /// </summary>
    public class object_property
    {
        public int id { get; set; } // id (Primary key)
        public string str_name { get; set; } // str_name (length: 45)
        public string str_displayname { get; set; } // str_displayname (length: 45)
        /// <summary>
        /// Table and field names are held as plain text, so renaming a column breaks the match
        /// silently and no compile-time check catches it.
        /// </summary>
        public string str_table { get; set; } // str_table (length: 45)
        public string str_field { get; set; } // str_field (length: 45)
        public string str_fieldtype { get; set; } // str_fieldtype (length: 45)
        public string str_parameterdefinition { get; set; } // str_parameterdefinition
        public string str_propertyparameter { get; set; } // str_propertyparameter
        /// <summary>
        /// Nullable, so sorting must decide where rows with no sort value go.
        /// </summary>
        public int? int_propertysort { get; set; } // int_propertysort
    }
}
