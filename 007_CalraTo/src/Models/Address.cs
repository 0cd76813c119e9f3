/*
 * JSON shape of one postal address inside an account's addresses list.
 */
using System;

namespace CalraTo.Models
{
    public class Address
    {
        public String type { get; set; }
        public String address { get; set; }
        public String zipcode { get; set; }
        public String state { get; set; }
        public String city { get; set; }
        public String country { get; set; }
    }
}
