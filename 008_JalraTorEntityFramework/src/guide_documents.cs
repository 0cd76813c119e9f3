/*
 * Names one document with non-nullable int ids that default to 0 when unset.
 */
namespace JalraTor.EntityFramework
{
    public partial class guide_documents
    {
        public int id { get; set; }
        public int int_docid { get; set; }
        public string str_name { get; set; }
        public string str_description { get; set; }
    }
}
