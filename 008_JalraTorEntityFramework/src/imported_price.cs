/*
 * Holds one imported_price row: pricelist and item number strings with a nullable decimal price,
 * plus company, flag and Guid fields.
 */
using System;

namespace JalraTor.EntityFramework
{
    public partial class imported_price
    {
        public string str_pricelist { get; set; }
        public string str_no { get; set; }
        public decimal? dec_price { get; set; }
        public int? int_company { get; set; }
        public int? int_nodelete { get; set; }
        public Guid? guid_id { get; set; }
        public int id { get; set; }
    }
}
