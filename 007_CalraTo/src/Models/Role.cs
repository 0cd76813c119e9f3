/*
 * Role reference held by users and products: name and id.
 */
using System;

namespace CalraTo.Models
{
    public class Role
    {
        public string name { get; set; }
        public Int32 id { get; set; }
    }
}
