using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
namespace JalraTor.EntityFramework
{
    /// <summary>
    /// Street range to postcode lookup. It has no id column; the key spans every property.
    /// </summary>
    public class postcode
    {
        /// <summary>
        /// The key is every column, so changing any field gives a different identity. Entity
        /// Framework cannot update such a row in place; it has to be removed and added again.
        /// </summary>
        public string str_street { get; set; } // str_street (Primary key) (length: 30)
        public string str_street_from { get; set; } // str_street_from (Primary key) (length: 30)
        public string str_street_to { get; set; } // str_street_to (Primary key) (length: 30)
        /// <summary>
        /// Non-nullable int, so leading zeros in a postcode are not kept.
        /// </summary>
        public int int_postcode { get; set; } // int_postcode (Primary key)
        public string str_city { get; set; } // str_city (Primary key) (length: 50)
        /// <summary>
        /// Code limited to 2 characters.
        /// </summary>
        public string str_lkf_code { get; set; } // str_lkf_code (Primary key) (length: 2)
        public string str_lan { get; set; } // str_lan (Primary key) (length: 50)
        public string str_kommun { get; set; } // str_kommun (Primary key) (length: 50)
        public int int_id { get; set; } // int_id (Primary key)
    }
}
