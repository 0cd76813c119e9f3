/*
 * Links one contract to one category, with a session number, as three nullable integers plus an
 * id.
 */
using System;

namespace JalraTor.EntityFramework
{
    public partial class contract_category
    {
        public int id { get; set; }
        public Nullable<int> int_contract { get; set; }
        public Nullable<int> int_sessionid { get; set; }
        public Nullable<int> int_category { get; set; }
    }
}
