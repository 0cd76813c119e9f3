/*
 * Stores one uploaded file of a document as raw bytes, with filename, size, content type and a
 * deletion flag.
 */
using System;

namespace JalraTor.EntityFramework
{
    public partial class document_file
    {
        public int id { get; set; }
        public Nullable<int> int_document { get; set; }
        public byte[] bin_data { get; set; }
        public string str_filename { get; set; }
        public Nullable<int> int_filesize { get; set; }
        public string str_contenttype { get; set; }
        /// <summary>
        /// The created time is a string here, not a DateTime.
        /// </summary>
        public string time_created { get; set; }
        public Nullable<int> int_deleted { get; set; }
    }
}
