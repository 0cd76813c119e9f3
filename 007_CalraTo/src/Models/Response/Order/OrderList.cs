/*
 * Response envelope for a list of orders; unlike the others, it does not implement IResponse.
 */
using System.Collections.Generic;

namespace CalraTo.Models.Response.Order
{
    public class OrderList
    {
        public List<CalraTo.Models.Order> data { get; set; }
        public Error error { get; set; }
        public Metadata metadata { get; set; }
    }
}
