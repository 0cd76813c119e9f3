/*
 * Holds one row of named values as public auto-properties with no behavior. A new instance has id
 * 0 and every other member null until assigned.
 */
using System;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
namespace JalraTor.EntityFramework
{
    public class access
    {
        public int id { get; set; }
        public string str_name { get; set; }
        public string str_displayname { get; set; }
        public Nullable<int> int_hidefromaccessgroup { get; set; }
        public Nullable<int> int_sort { get; set; }
        public Nullable<int> int_hidden { get; set; }
        public Nullable<int> int_system { get; set; }
        public string str_category { get; set; }
    }
}
