/*
 * Holds one event entry: nullable int columns, a tag string and two timestamps, all settable with
 * no checks. A new instance has id 0 and the rest null.
 */
using System;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
namespace JalraTor.EntityFramework
{
    public class cabinet_event
    {
        public int id { get; set; }
        public Nullable<int> int_cabinet { get; set; }
        public Nullable<int> int_eventtype { get; set; }
        public Nullable<int> int_salesman { get; set; }
        public Nullable<int> int_position { get; set; }
        public string str_tagno { get; set; }
        public Nullable<System.DateTime> time_created { get; set; }
        public Nullable<System.DateTime> time_modified { get; set; }
    }
}
