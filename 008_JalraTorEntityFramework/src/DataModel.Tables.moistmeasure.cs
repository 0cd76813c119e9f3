using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
namespace JalraTor.EntityFramework
{
    /// <summary>
    /// Row type for a moisture measurement point. Every column but id is nullable, so code reading
    /// it must handle null for each field.
    /// </summary>
    public class moistmeasure
    {
        public int id { get; set; } // id (Primary key)
        /// <summary>
        /// Holds a workorder id by value only; no navigation property or foreign key is declared
        /// here, so the link is not enforced by this class.
        /// </summary>
        public int? int_workorder { get; set; } // int_workorder
        public string str_place { get; set; } // str_place (length: 45)
        public string str_point { get; set; } // str_point (length: 45)
        public int? int_material { get; set; } // int_material
        /// <summary>
        /// Depths and height are kept as free text of up to 45 characters, not numbers, so they
        /// cannot be compared or summed without parsing.
        /// </summary>
        public string str_materialdepth { get; set; } // str_materialdepth (length: 45)
        public string str_measuredepth { get; set; } // str_measuredepth (length: 45)
        public string str_measureheight { get; set; } // str_measureheight (length: 45)
        public string str_comment { get; set; } // str_comment (length: 1000)
        /// <summary>
        /// Stored as a nullable int rather than a bool, so null, 0 and any other value are all
        /// possible and callers must decide which counts as deleted.
        /// </summary>
        public int? int_deleted { get; set; } // int_deleted
        public System.DateTime? time_created { get; set; } // time_created
        public System.DateTime? time_modified { get; set; } // time_modified
        public int? int_surface { get; set; } // int_surface
    }
}
