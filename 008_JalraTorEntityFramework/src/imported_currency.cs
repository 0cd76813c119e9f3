/*
 * Holds one imported currency code with a company, timestamps, a no-delete flag and an optional
 * Guid. Every property except id is nullable.
 */
namespace JalraTor.EntityFramework
{
    using System;
    
    public partial class imported_currency
    {
        public int id { get; set; }
        public Nullable<int> int_company { get; set; }
        public string str_code { get; set; }
        public Nullable<System.DateTime> time_created { get; set; }
        public Nullable<System.DateTime> time_modified { get; set; }
        public Nullable<int> int_nodelete { get; set; }
        public Nullable<System.Guid> guid_id { get; set; }
    }
}
