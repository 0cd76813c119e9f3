/*
 * Holds an id, name and serial strings, a nullable quantity, a nullable session field and a
 * creation time. Nothing checks the quantity's sign or range.
 */
using System;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
namespace JalraTor.EntityFramework
{
    public class article_stocklabel
    {
        public int id { get; set; }
        public string str_name { get; set; }
        public string str_serialno { get; set; }
        public Nullable<int> int_quantity { get; set; }
        public Nullable<int> int_sessionid { get; set; }
        public Nullable<System.DateTime> time_created { get; set; }
    }
}
