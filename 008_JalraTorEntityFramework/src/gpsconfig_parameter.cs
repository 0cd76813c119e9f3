/*
 * Holds one configuration parameter as an XML path, a value type name and the value as text, plus
 * parameter id, index and model numbers.
 */
namespace JalraTor.EntityFramework
{
    using System;
    
    public partial class gpsconfig_parameter
    {
        public int id { get; set; }
        public Nullable<int> int_gpsconfig { get; set; }
        public Nullable<int> int_parameterid { get; set; }
        public string str_xmlpath { get; set; }
        public string str_valuetype { get; set; }
        public Nullable<int> int_index { get; set; }
        public string str_value { get; set; }
        public Nullable<int> int_model { get; set; }
    }
}
