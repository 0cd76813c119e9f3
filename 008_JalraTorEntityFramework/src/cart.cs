/*
 * Generic row of 32 string slots, str_0 to str_31, plus a list name, a session field, three int
 * flags and timestamps. The slots are separate properties, not an array, so indexed access needs
 * reflection or a switch on the number.
 */
using System;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
namespace JalraTor.EntityFramework
{
    public class cart
    {
        /// <summary>
        /// Only id is non-nullable, and every slot starts null, so readers must treat null and
        /// empty text as separate cases.
        /// </summary>
        public int id { get; set; }
        public Nullable<int> int_sessionid { get; set; }
        public string str_listname { get; set; }
        public Nullable<int> int_modified { get; set; }
        public string str_0 { get; set; }
        public string str_1 { get; set; }
        public string str_2 { get; set; }
        public string str_3 { get; set; }
        public string str_4 { get; set; }
        public string str_5 { get; set; }
        public string str_6 { get; set; }
        public string str_7 { get; set; }
        public string str_8 { get; set; }
        public string str_9 { get; set; }
        public string str_10 { get; set; }
        public string str_11 { get; set; }
        public string str_12 { get; set; }
        public string str_13 { get; set; }
        public string str_14 { get; set; }
        public string str_15 { get; set; }
        public string str_16 { get; set; }
        public string str_17 { get; set; }
        public string str_18 { get; set; }
        public string str_19 { get; set; }
        public string str_20 { get; set; }
        public string str_21 { get; set; }
        public string str_22 { get; set; }
        public string str_23 { get; set; }
        public string str_24 { get; set; }
        public Nullable<int> int_selected { get; set; }
        public Nullable<int> int_hidden { get; set; }
        public Nullable<int> int_group { get; set; }
        /// <summary>
        /// str_25 to str_31 are declared after int_group rather than with the earlier slots.
        /// Declaration order does not change how they are read or set.
        /// </summary>
        public string str_25 { get; set; }
        public string str_26 { get; set; }
        public string str_27 { get; set; }
        public string str_28 { get; set; }
        public string str_29 { get; set; }
        public string str_30 { get; set; }
        public string str_31 { get; set; }
        public Nullable<System.DateTime> time_created { get; set; }
        public Nullable<System.DateTime> time_modified { get; set; }
    }
}
