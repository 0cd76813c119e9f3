/*
 * Holds one imported article with a number, a name, a decimal buy price and an optional Guid.
 * Every property except id is nullable.
 */
namespace JalraTor.EntityFramework
{
    using System;
    
    public partial class imported_article
    {
        public int id { get; set; }
        public string str_no { get; set; }
        public Nullable<decimal> dec_pricebuy { get; set; }
        public string str_name { get; set; }
        public Nullable<int> int_company { get; set; }
        public Nullable<int> int_nodelete { get; set; }
        public Nullable<System.Guid> guid_id { get; set; }
    }
}
