/*
 * Keeps an id, a nullable int, a nullable date and two text fields as settable properties with no
 * logic or validation.
 */
using System;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
namespace JalraTor.EntityFramework
{
    public class announcement
    {
        public int id { get; set; }
        public Nullable<int> int_workorder { get; set; }
        public Nullable<System.DateTime> time_date { get; set; }
        public string str_text { get; set; }
        public string str_header { get; set; }
    }
}
