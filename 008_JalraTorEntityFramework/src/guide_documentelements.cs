/*
 * Places one element in a document by int_docid, int_elementid and int_order, with configuration
 * text and a hash. Unlike most entities here, its ids, creator and creation time are non-nullable.
 */
namespace JalraTor.EntityFramework
{
    using System;
    
    public partial class guide_documentelements
    {
        public int id { get; set; }
        public int int_docid { get; set; }
        public int int_elementid { get; set; }
        public System.DateTime time_created { get; set; }
        public Nullable<System.DateTime> time_updated { get; set; }
        public int int_createdby { get; set; }
        public Nullable<int> int_updatedby { get; set; }
        public string str_configuration { get; set; }
        public int int_order { get; set; }
        public string str_hash { get; set; }
    }
}
