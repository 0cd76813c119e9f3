/*
 * Holds one imported account: number and text, company, allowed, no-delete and inactive flags, and
 * an optional Guid. Every property except id is nullable.
 */
namespace JalraTor.EntityFramework
{
    using System;
    
    public partial class imported_account
    {
        public int id { get; set; }
        public Nullable<int> int_company { get; set; }
        public string str_number { get; set; }
        public string str_text { get; set; }
        public Nullable<System.DateTime> time_created { get; set; }
        public Nullable<System.DateTime> time_modified { get; set; }
        public Nullable<int> int_projectallowed { get; set; }
        public Nullable<int> int_profitcentreallowed { get; set; }
        public Nullable<int> int_nodelete { get; set; }
        /// <summary>
        /// This is a nullable Guid, so an account can exist without one, and lookups by Guid must
        /// skip nulls.
        /// </summary>
        public Nullable<System.Guid> guid_id { get; set; }
        public Nullable<int> int_inactive { get; set; }
    }
}
