/*
 * Response envelope for products; the article import reads only its data list.
 */
using System.Collections.Generic;

namespace CalraTo.Models.Response.Product
{
    public class ProductList : IResponse<List<CalraTo.Models.Product>>
    {
        public List<CalraTo.Models.Product> data { get; set; }
        public Error error { get; set; }
        public Metadata metadata { get; set; }
    }
}
