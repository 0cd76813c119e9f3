/*
 * JSON shape of a product in a ProductList, which the article import compares with
 * imported_article rows. MapTo names str_no for id and str_name for name; the remaining fields
 * have no MapTo attribute.
 */
using System;
using System.Collections.Generic;

namespace CalraTo.Models
{
    public class Product
    {
        [JalraTor.EntityFramework.Mapping.MapTo("str_no", true)]
        public Int32 id { get; set; }
         
        [JalraTor.EntityFramework.Mapping.MapTo("str_name")]
        public String name { get; set; }
        public double listPrice { get; set; }
        public Int32 active { get; set; }
        public Category category { get; set; }
        public Int32 sortId { get; set; }
        public Int32 isMultiCurrency { get; set; }
        public List<Custom> custom { get; set; }
        public List<Role> roles { get; set; }
        public List<Currency> currencies { get; set; }
    }
}
