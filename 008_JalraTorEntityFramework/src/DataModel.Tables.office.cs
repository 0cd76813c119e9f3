using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
namespace JalraTor.EntityFramework
{
    /// <summary>
    /// Office row with address and a bounding box.
    /// </summary>
    public class office
    {
        public int id { get; set; } // id (Primary key)
        public string str_name { get; set; } // str_name (length: 45)
        public string str_address1 { get; set; } // str_address1 (length: 45)
        public string str_address2 { get; set; } // str_address2 (length: 45)
        public string str_postcode { get; set; } // str_postcode (length: 45)
        public string str_city { get; set; } // str_city (length: 45)
        public string str_telephone { get; set; } // str_telephone (length: 45)
        public string str_telefax { get; set; } // str_telefax (length: 45)
        public System.DateTime? time_created { get; set; } // time_created
        public System.DateTime? time_modified { get; set; } // time_modified
        /// <summary>
        /// The four min/max values form a latitude/longitude rectangle. Each one is nullable, so a
        /// box may be incomplete, and nothing here checks that min is at most max.
        /// </summary>
        public decimal? dec_lat_min { get; set; } // dec_lat_min
        public decimal? dec_lng_min { get; set; } // dec_lng_min
        public decimal? dec_lat_max { get; set; } // dec_lat_max
        public decimal? dec_lng_max { get; set; } // dec_lng_max
        /// <summary>
        /// Phone-like text of at most 45 characters; its format is not checked here.
        /// </summary>
        public string str_otpmobile { get; set; } // str_otpmobile (length: 45)
        public int? int_sortindex { get; set; } // int_sortindex
    }
}
