/*
 * Keeps five nullable int columns and an id. id is declared last, which has no effect on how C#
 * code reads or sets it.
 */
using System;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
namespace JalraTor.EntityFramework
{
    public class cabinet_state
    {
        public Nullable<int> int_cabinet { get; set; }
        public Nullable<int> int_position { get; set; }
        public Nullable<int> int_direction { get; set; }
        public Nullable<int> int_state { get; set; }
        public Nullable<int> int_serial { get; set; }
        public int id { get; set; }
    }
}
