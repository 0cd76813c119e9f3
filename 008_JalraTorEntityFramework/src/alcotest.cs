/*
 * Holds an id, a nullable date and three nullable int fields. A new instance starts with id 0 and
 * the rest null.
 */
using System;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
namespace JalraTor.EntityFramework
{
    public class alcotest
    {
        public int id { get; set; }
        public Nullable<System.DateTime> time_date { get; set; }
        public Nullable<int> int_salesman { get; set; }
        public Nullable<int> int_cabinet { get; set; }
        public Nullable<int> int_status { get; set; }
    }
}
