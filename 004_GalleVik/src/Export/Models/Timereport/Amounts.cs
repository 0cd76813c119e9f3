/*
 * Holds the amount block of one transaction for XML serialization: a sign flag, amounts in base
 * and transaction currency, a quantity and up to three extra values. Every field is nullable and
 * has its own ShouldSerialize method, so XmlSerializer writes only the fields that were set.
 */
using System.Xml.Serialization;

namespace GalleVik.Export.Models.Timereport {
    [XmlType(Namespace = "http://services.agresso.com/schema/ABWTransaction/2011/11/14")]
    public class Amounts {
        [XmlElement(ElementName = "DcFlag", Namespace = "http://services.agresso.com/schema/ABWTransaction/2011/11/14")]
        public short? DcFlag { get; set; }
        /// <summary>
        /// Amount and CurrAmount sit in the schema-library namespace while the other elements use
        /// the transaction namespace, so the serializer writes them with different prefixes.
        /// </summary>
        [XmlElement(ElementName = "Amount", Namespace = "http://services.agresso.com/schema/ABWSchemaLib/2011/11/14")]
        public decimal? Amount { get; set; }
        [XmlElement(ElementName = "CurrAmount", Namespace = "http://services.agresso.com/schema/ABWSchemaLib/2011/11/14")]
        public decimal? CurrAmount { get; set; }
        [XmlElement(ElementName = "Number1", Namespace = "http://services.agresso.com/schema/ABWTransaction/2011/11/14")]
        public int? Number1 { get; set; }
        [XmlElement(ElementName = "Value1", Namespace = "http://services.agresso.com/schema/ABWTransaction/2011/11/14")]
        public decimal? Value1 { get; set; }
        [XmlElement(ElementName = "Value2", Namespace = "http://services.agresso.com/schema/ABWTransaction/2011/11/14")]
        public decimal? Value2 { get; set; }
        [XmlElement(ElementName = "Value3", Namespace = "http://services.agresso.com/schema/ABWTransaction/2011/11/14")]
        public decimal? Value3 { get; set; }
        /// <summary>
        /// XmlSerializer finds ShouldSerializeX methods by naming convention. Returning false for a
        /// null value leaves the element out entirely instead of writing an empty or nil one.
        /// </summary>
        public bool ShouldSerializeDcFlag() {
            return DcFlag.HasValue;
        }
        public bool ShouldSerializeAmount() {
            return Amount.HasValue;
        }
        public bool ShouldSerializeCurrAmount() {
            return CurrAmount.HasValue;
        }
        public bool ShouldSerializeNumber1() {
            return Number1.HasValue;
        }
        public bool ShouldSerializeValue1() {
            return Value1.HasValue;
        }
        public bool ShouldSerializeValue2() {
            return Value2.HasValue;
        }
        public bool ShouldSerializeValue3() {
            return Value3.HasValue;
        }
    }
}
