/*
 * A manual pre-invoice line built from a charge. It holds buy and sale prices, the charge period,
 * name, article number, work order id, quantity and a resolved Unit.
 */
using System;

namespace Melroro.Also.ImportInvoices.Models.Melroro {
    public class PreinvoiceLineManual {
        public decimal Price { get; set; }
        public decimal Pricebuy { get; set; }
        public DateTime End { get; set; }
        public DateTime Start { get; set; }
        public DateTime Created { get; set; }
        public string Name { get; set; }
        public string ArticleNo { get; set; }
        public int WorkorderId { get; set; }
        public decimal Quantity { get; set; }
        public Unit Unit { get; set; }
        public bool NoCost { get; set; }
    }
}
