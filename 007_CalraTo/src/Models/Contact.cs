/*
 * Contact reference on an order: name, id and email address.
 */
using System;

namespace CalraTo.Models
{
    public class Contact
    {
        public String name { get; set; }
        public Int32 id { get; set; }
        public String email { get; set; }
    }
}
