/*
 * Holds one named template's data text, tagged with nullable int_guide and int_salesman values.
 */
namespace JalraTor.EntityFramework
{
    using System;
    
    public partial class guide_template
    {
        public int id { get; set; }
        public Nullable<int> int_guide { get; set; }
        public string str_name { get; set; }
        public Nullable<int> int_salesman { get; set; }
        public string str_data { get; set; }
    }
}
