/*
 * One custom field value, keyed by its numeric field id.
 */
using System;

namespace CalraTo.Models
{
    public class Custom
    {
        public Int32 fieldId { get; set; }
        public String value { get; set; }
    }
}
