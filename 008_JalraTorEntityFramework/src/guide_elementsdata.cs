/*
 * Stores element data text with non-nullable document and element ids plus element and instance
 * hash strings.
 */
namespace JalraTor.EntityFramework
{
    public partial class guide_elementsdata
    {
        public int id { get; set; }
        public int int_docid { get; set; }
        public int int_elementid { get; set; }
        public string str_data { get; set; }
        public string str_element_hash { get; set; }
        public string str_doc_instance_hash { get; set; }
    }
}
