/*
 * Describes one stored file by name, folder, resource and category values, with created, updated
 * and deleted ids and timestamps, and no logic attached.
 */
namespace JalraTor.EntityFramework
{
    using System;
    
    public partial class filemanager
    {
        public int id { get; set; }
        public string str_filename { get; set; }
        public string str_folder { get; set; }
        public Nullable<int> int_createdby { get; set; }
        public Nullable<int> int_updatedby { get; set; }
        public Nullable<int> int_deletedby { get; set; }
        public Nullable<System.DateTime> time_created { get; set; }
        public Nullable<System.DateTime> time_updated { get; set; }
        public Nullable<System.DateTime> time_deleted { get; set; }
        public string str_resource { get; set; }
        public Nullable<int> int_resourcetype { get; set; }
        public Nullable<int> int_category { get; set; }
        public Nullable<int> int_status { get; set; }
        /// <summary>
        /// int_deleted is a nullable int flag kept alongside time_deleted, and nothing here keeps
        /// the two consistent, so filtering must check both.
        /// </summary>
        public Nullable<int> int_deleted { get; set; }
        public string str_hash { get; set; }
    }
}
