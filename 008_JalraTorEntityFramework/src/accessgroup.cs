/*
 * Carries an id, a name, two nullable timestamps and a nullable int as settable properties. It
 * holds values only and checks none of them.
 */
using System;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
namespace JalraTor.EntityFramework
{
    public class accessgroup
    {
        public int id { get; set; }
        public string str_name { get; set; }
        public Nullable<System.DateTime> time_created { get; set; }
        public Nullable<System.DateTime> time_modified { get; set; }
        public Nullable<int> int_category { get; set; }
    }
}
