/*
 * Client reference inside orders and files, with its name, id and users.
 */
using System;
using System.Collections.Generic;

namespace CalraTo.Models
{
    public class Client
    {
        public String name { get; set; }
        public Int32 id { get; set; }
        public List<User> users { get; set; }
    }
}
