/*
 * Totals block of the invoice order: the amount excluding tax, the tax, the discount percent and
 * amount, and the amount including tax. Only TotalExclTax is non-nullable, so it is always
 * written, as 0 when unset. The four nullable totals are each left out while null through their
 * ShouldSerialize methods.
 */
using System.Xml.Serialization;

namespace GalleVik.Export.Models.Invoice
{
    [XmlType(Namespace = "http://services.agresso.com/schema/ABWOrder/2011/11/14")]
    public class Summary
    {
        [XmlElement(ElementName = "TotalExclTax", Namespace = "http://services.agresso.com/schema/ABWSchemaLib/2011/11/14")]
        public decimal TotalExclTax { get; set; }
        [XmlElement(ElementName = "TotalTax", Namespace = "http://services.agresso.com/schema/ABWSchemaLib/2011/11/14")]
        public decimal? TotalTax { get; set; }
        /// <summary>
        /// For example, a 10 per cent discount set here, with OrderDiscAmount left null, writes
        /// only OrderDiscPct.
        /// </summary>
        [XmlElement(ElementName = "OrderDiscPct", Namespace = "http://services.agresso.com/schema/ABWSchemaLib/2011/11/14")]
        public float? OrderDiscPct { get; set; }
        [XmlElement(ElementName = "OrderDiscAmount", Namespace = "http://services.agresso.com/schema/ABWSchemaLib/2011/11/14")]
        public decimal? OrderDiscAmount { get; set; }
        [XmlElement(ElementName = "TotalInclTax", Namespace = "http://services.agresso.com/schema/ABWSchemaLib/2011/11/14")]
        public decimal? TotalInclTax { get; set; }

        public bool ShouldSerializeOrderDiscAmount()
        {
            return OrderDiscAmount.HasValue;
        }
        public bool ShouldSerializeTotalTax()
        {
            return TotalTax.HasValue;
        }
        public bool ShouldSerializeOrderDiscPct()
        {
            return OrderDiscPct.HasValue;
        }
        public bool ShouldSerializeTotalInclTax()
        {
            return TotalInclTax.HasValue;
        }
    }
}
