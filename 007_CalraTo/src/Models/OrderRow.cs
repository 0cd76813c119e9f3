/*
 * One order line with quantity, prices, discount, sort position, custom fields and the product,
 * linked by productId and orderId.
 */
using System;
using System.Collections.Generic;

namespace CalraTo.Models
{
    public class OrderRow
    {
        public Int32 id { get; set; }
        public double quantity { get; set; }
        public double price { get; set; }
        public double discount { get; set; }
        public List<Custom> custom { get; set; }
        public Int32 productId { get; set; }
        public Int32 sortId { get; set; }
        public double listPrice { get; set; }
        public Product product { get; set; }
        public Int32 orderId { get; set; }
    }
}
