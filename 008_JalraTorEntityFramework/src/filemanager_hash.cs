/*
 * Records one hash entry that links a path and file name to a salesman, a resource, a validity end
 * time and a download count limit.
 */
namespace JalraTor.EntityFramework
{
    using System;
    
    public partial class filemanager_hash
    {
        public int id { get; set; }
        public string str_hash { get; set; }
        public string str_path { get; set; }
        public string str_file { get; set; }
        public Nullable<int> int_salesman { get; set; }
        public Nullable<System.DateTime> time_created { get; set; }
        public Nullable<System.DateTime> time_validuntil { get; set; }
        /// <summary>
        /// This limit is nullable, so a null limit must be handled separately from a limit of zero.
        /// </summary>
        public Nullable<int> int_allowed_downloads { get; set; }
        public Nullable<int> int_resourcetype { get; set; }
        public Nullable<int> int_resource { get; set; }
    }
}
