using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
namespace JalraTor.EntityFramework
{
    /// <summary>
    /// Named postprocess step set.
    /// </summary>
    public class postprocess
    {
        public int id { get; set; } // id (Primary key)
        public string str_name { get; set; } // str_name (length: 45)
        /// <summary>
        /// Script is capped at 256 characters and folder at 128.
        /// </summary>
        public string str_script { get; set; } // str_script (length: 256)
        public string str_folder { get; set; } // str_folder (length: 128)
        public System.DateTime? time_created { get; set; } // time_created
        public System.DateTime? time_modified { get; set; } // time_modified
        public int? int_deleted { get; set; } // int_deleted
    }
}
