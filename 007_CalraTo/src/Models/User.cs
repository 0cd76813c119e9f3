/*
 * User reference with id, name, role and email, used by orders and files.
 */
using System;

namespace CalraTo.Models
{
    public class User
    {
        public Int32 id { get; set; }
        public string name { get; set; }
        public Role role { get; set; }
        public string email { get; set; }
    }
}
