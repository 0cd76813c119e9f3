/*
 * Describes one element with a name, a description and a default configuration string. Its ids are
 * non-nullable.
 */
namespace JalraTor.EntityFramework
{
    public partial class guide_elements
    {
        public int id { get; set; }
        public int int_elementid { get; set; }
        public string str_name { get; set; }
        public string str_description { get; set; }
        public string str_defaultconfiguration { get; set; }
    }
}
