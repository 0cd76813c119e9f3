/*
 * Describes one document: a name, template text, and two access strings, one for a new page and
 * one for file upload.
 */
namespace JalraTor.EntityFramework
{
    public partial class document
    {
        public int id { get; set; }
        public string str_name { get; set; }
        public string str_template { get; set; }
        public string str_access_newpage { get; set; }
        public string str_access_fileupload { get; set; }
    }
}
