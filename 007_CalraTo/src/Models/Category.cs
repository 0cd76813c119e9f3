/*
 * Name and id of a product's category, as sent in JSON.
 */
using System;

namespace CalraTo.Models
{
    public class Category
    {
        public String name { get; set; }
        public Int32 id { get; set; }
    }
}
