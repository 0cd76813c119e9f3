/*
 * Stores an int? type, int? columns, an operator string and a value string. The class only holds
 * the operator and value as text and evaluates nothing.
 */
using System;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
namespace JalraTor.EntityFramework
{
    public class attest_condition
    {
        public int id { get; set; }
        public Nullable<int> int_type { get; set; }
        public Nullable<int> int_attester { get; set; }
        public Nullable<int> int_property { get; set; }
        public string str_operator { get; set; }
        public string str_value { get; set; }
        public Nullable<int> int_group { get; set; }
        public Nullable<int> int_disabled { get; set; }
    }
}
