/*
 * One currency code with its price, listed on a product.
 */
using System;

namespace CalraTo.Models
{
    public class Currency
    {
        public string currency { get; set; }
        public double price { get; set; }
    }
}
