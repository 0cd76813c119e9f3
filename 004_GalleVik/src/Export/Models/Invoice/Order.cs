/*
 * Top of the invoice order tree: order number, voucher and transaction type, and period, followed
 * by Header, Details and Summary. Creating an Order also runs the Header constructor, so one new
 * Order() yields the whole nested tree ready to fill.
 */
using System.Xml.Serialization;

namespace GalleVik.Export.Models.Invoice
{
    [XmlType(Namespace = "http://services.agresso.com/schema/ABWOrder/2011/11/14")]
    public class Order
    {
        [XmlElement(ElementName = "OrderNo", Namespace = "http://services.agresso.com/schema/ABWSchemaLib/2011/11/14")]
        public long? OrderNo { get; set; }
        [XmlElement(ElementName = "VoucherType", Namespace = "http://services.agresso.com/schema/ABWSchemaLib/2011/11/14")]
        public string VoucherType { get; set; }
        [XmlElement(ElementName = "TransType", Namespace = "http://services.agresso.com/schema/ABWOrder/2011/11/14")]
        public string TransType { get; set; }
        [XmlElement(ElementName = "Period", Namespace = "http://services.agresso.com/schema/ABWSchemaLib/2011/11/14")]
        public int? Period { get; set; }
        [XmlElement(ElementName = "Header", Namespace = "http://services.agresso.com/schema/ABWOrder/2011/11/14")]
        public Header Header { get; set; }
        [XmlElement(ElementName = "Details", Namespace = "http://services.agresso.com/schema/ABWOrder/2011/11/14")]
        public Details Details { get; set; }
        [XmlElement(ElementName = "Summary", Namespace = "http://services.agresso.com/schema/ABWOrder/2011/11/14")]
        public Summary Summary { get; set; }

        public Order()
        {
            // Header's own constructor then creates its parties, reference list and attachment
            // block.
            Header = new Header();
            Details = new Details();
            Summary = new Summary();
        }

        /// <summary>
        /// Period is left out while null, so an order without a period writes no Period element.
        /// </summary>
        public bool ShouldSerializePeriod()
        {
            return Period.HasValue;
        }
    }
}
