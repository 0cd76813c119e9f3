using System;

namespace CalraTo.Models
{
    /// <summary>
    /// Paging figures of a list response: total count, limit and offset.
    /// </summary>
    public class Metadata
    {
        public Int32 total { get; set; }
        public Int32 limit { get; set; }
        public Int32 offset { get; set; }
    }
}
