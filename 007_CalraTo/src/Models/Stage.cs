/*
 * Order stage reference with its name and id.
 */
using System;

namespace CalraTo.Models
{
    public class Stage
    {
        public string name { get; set; }
        public Int32 id { get; set; }
    }
}
