using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
namespace JalraTor.EntityFramework
{
    /// <summary>
    /// One reading taken at a measurement point.
    /// </summary>
    public class moistmeasure_line
    {
        public int id { get; set; } // id (Primary key)
        /// <summary>
        /// Points back to moistmeasure.id by value; nothing in this class enforces that the parent
        /// row exists.
        /// </summary>
        public int? int_moistmeasure { get; set; } // int_moistmeasure
        /// <summary>
        /// The key is marked on both id and this string, so the date is part of the key. It is text
        /// of at most 16 characters rather than a DateTime, so ordering follows string comparison.
        /// </summary>
        public string time_date { get; set; } // time_date (Primary key) (length: 16)
        public int? int_method { get; set; } // int_method
        public int? int_salesman { get; set; } // int_salesman
        public decimal? dec_temperature { get; set; } // dec_temperature
        public decimal? dec_relativehumidity { get; set; } // dec_relativehumidity
        /// <summary>
        /// Kept as text of up to 45 characters, unlike the decimal moisture content below, so it
        /// may not parse as a number.
        /// </summary>
        public string str_moistquota { get; set; } // str_moistquota (length: 45)
        public decimal? dec_moistcontent { get; set; } // dec_moistcontent
        /// <summary>
        /// This comment column allows only 45 characters, unlike the 1000 allowed on the parent
        /// measurement.
        /// </summary>
        public string str_comment { get; set; } // str_comment (length: 45)
        public int? int_deleted { get; set; } // int_deleted
        public System.DateTime? time_created { get; set; } // time_created
        public System.DateTime? time_modified { get; set; } // time_modified
        public string str_probe { get; set; } // str_probe (length: 45)
        public string str_moistindicator { get; set; } // str_moistindicator (length: 64)
    }
}
