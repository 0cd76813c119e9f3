/*
 * Stores an id plus six nullable int columns. Three of them, int_project0 to int_project2, are
 * separate properties rather than a collection, and no code here relates them.
 */
using System;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
namespace JalraTor.EntityFramework
{
    public class accessgroup_link
    {
        public int id { get; set; }
        public Nullable<int> int_accessgroup { get; set; }
        public Nullable<int> int_project0 { get; set; }
        public Nullable<int> int_project1 { get; set; }
        public Nullable<int> int_project2 { get; set; }
        public Nullable<int> int_workorder { get; set; }
        public Nullable<int> int_auto { get; set; }
    }
}
