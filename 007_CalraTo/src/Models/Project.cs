/*
 * Project reference on an order, holding its name and id.
 */
using System;

namespace CalraTo.Models
{
    public class Project
    {
        public string name { get; set; }
        public Int32 id { get; set; }
    }
}
