/*
 * Holds one attachment of an email_log: bytes, filename, content type and cid. int_email_log_id is
 * a plain int.
 */
namespace JalraTor.EntityFramework
{
    public partial class email_log_attachment
    {
        public int id { get; set; }
        public int int_email_log_id { get; set; }
        public byte[] bin_data { get; set; }
        public string str_filename { get; set; }
        public string str_contenttype { get; set; }
        public string str_cid { get; set; }
    }
}
