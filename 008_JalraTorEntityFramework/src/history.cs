/*
 * Records one history entry with a name, script, query string and description, plus several
 * nullable ids and flags.
 */
namespace JalraTor.EntityFramework
{
    using System;
    
    public partial class history
    {
        public int id { get; set; }
        public Nullable<int> int_salesman { get; set; }
        public string str_name { get; set; }
        public string str_script { get; set; }
        public string str_querystring { get; set; }
        /// <summary>
        /// This is a nullable byte, so unlike the int flags beside it, it can only hold values from
        /// 0 to 255.
        /// </summary>
        public Nullable<byte> int_returnpoint { get; set; }
        public string str_description { get; set; }
        public Nullable<int> int_hidden { get; set; }
        public Nullable<int> int_resourceid { get; set; }
        public Nullable<int> int_tab { get; set; }
        public Nullable<int> int_sessionid { get; set; }
    }
}
