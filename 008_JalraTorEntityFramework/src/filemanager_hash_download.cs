/*
 * Logs one download as an int_filemanager_hash value, the str_ip text, a time and an int_granted
 * flag, all nullable.
 */
namespace JalraTor.EntityFramework
{
    using System;
    
    public partial class filemanager_hash_download
    {
        public int id { get; set; }
        public Nullable<int> int_filemanager_hash { get; set; }
        public string str_ip { get; set; }
        public Nullable<System.DateTime> time_download { get; set; }
        public Nullable<int> int_granted { get; set; }
    }
}
