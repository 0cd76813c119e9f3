/*
 * Response envelope for a list of files: data, an error block and paging metadata.
 */
using System.Collections.Generic;

namespace CalraTo.Models.Response.File
{
    public class FileList : IResponse<List<CalraTo.Models.File>>
    {
        public List<CalraTo.Models.File> data { get; set; }
        public Error error { get; set; }
        public Metadata metadata { get; set; }
    }
}
