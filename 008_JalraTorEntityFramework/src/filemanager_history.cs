/*
 * Records a file path and a project name with a nullable deleted flag and modification time, and
 * holds no logic.
 */
namespace JalraTor.EntityFramework
{
    using System;
    
    public partial class filemanager_history
    {
        public int id { get; set; }
        public string str_filepath { get; set; }
        public string str_project { get; set; }
        public Nullable<int> int_deleted { get; set; }
        public Nullable<System.DateTime> time_modified { get; set; }
    }
}
