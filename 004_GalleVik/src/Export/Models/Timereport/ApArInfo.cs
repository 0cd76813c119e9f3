/*
 * Holds the ApAr details of a transaction for XML serialization: party type and number, invoice
 * and payment terms, references to other documents, a nested SundryInfo block and complaint
 * fields. Elements are split between the schema-library and transaction namespaces, as each
 * attribute states. XmlSerializer skips reference-type fields left null by itself, while the
 * nullable numbers rely on the ShouldSerialize methods at the end. So an instance can carry only
 * the fields a caller fills in.
 */
using System.Xml.Serialization;

namespace GalleVik.Export.Models.Timereport {
    [XmlType(Namespace = "http://services.agresso.com/schema/ABWTransaction/2011/11/14")]
    public class ApArInfo {
        /// <summary>
        /// ApArType and ApArNo are plain strings; nothing here checks them against each other or
        /// against any list of allowed values.
        /// </summary>
        [XmlElement(ElementName = "ApArType", Namespace = "http://services.agresso.com/schema/ABWSchemaLib/2011/11/14")]
        public string ApArType { get; set; }
        [XmlElement(ElementName = "ApArNo", Namespace = "http://services.agresso.com/schema/ABWSchemaLib/2011/11/14")]
        public string ApArNo { get; set; }
        [XmlElement(ElementName = "FactorShort", Namespace = "http://services.agresso.com/schema/ABWTransaction/2011/11/14")]
        public string FactorShort { get; set; }
        [XmlElement(ElementName = "InvoiceNo", Namespace = "http://services.agresso.com/schema/ABWSchemaLib/2011/11/14")]
        public string InvoiceNo { get; set; }
        [XmlElement(ElementName = "Responsible", Namespace = "http://services.agresso.com/schema/ABWSchemaLib/2011/11/14")]
        public string Responsible { get; set; }
        /// <summary>
        /// DueDate, DiscDate, ArrivalDate and ComplaintDate are strings, not DateTime, so the
        /// caller chooses the text format and the serializer writes it unchanged.
        /// </summary>
        [XmlElement(ElementName = "DueDate", Namespace = "http://services.agresso.com/schema/ABWSchemaLib/2011/11/14")]
        public string DueDate { get; set; }
        [XmlElement(ElementName = "DiscDate", Namespace = "http://services.agresso.com/schema/ABWTransaction/2011/11/14")]
        public string DiscDate { get; set; }
        /// <summary>
        /// Discount is the only decimal here; ShouldSerializeDiscount drops it from the output when
        /// it is null.
        /// </summary>
        [XmlElement(ElementName = "Discount", Namespace = "http://services.agresso.com/schema/ABWSchemaLib/2011/11/14")]
        public decimal? Discount { get; set; }
        [XmlElement(ElementName = "BacsId", Namespace = "http://services.agresso.com/schema/ABWSchemaLib/2011/11/14")]
        public string BacsId { get; set; }
        [XmlElement(ElementName = "PayMethod", Namespace = "http://services.agresso.com/schema/ABWSchemaLib/2011/11/14")]
        public string PayMethod { get; set; }
        [XmlElement(ElementName = "PayFlag", Namespace = "http://services.agresso.com/schema/ABWTransaction/2011/11/14")]
        public short? PayFlag { get; set; }
        [XmlElement(ElementName = "CurrLicense", Namespace = "http://services.agresso.com/schema/ABWTransaction/2011/11/14")]
        public string CurrLicense { get; set; }
        /// <summary>
        /// The reference ids differ in width: VoucherRef, ArriveId and OrderNo are long, while
        /// SequenceNo and OrigReference are int. Values beyond int range therefore fit only in the
        /// first group.
        /// </summary>
        [XmlElement(ElementName = "VoucherRef", Namespace = "http://services.agresso.com/schema/ABWSchemaLib/2011/11/14")]
        public long? VoucherRef { get; set; }
        [XmlElement(ElementName = "SequenceNo", Namespace = "http://services.agresso.com/schema/ABWSchemaLib/2011/11/14")]
        public int? SequenceNo { get; set; }
        [XmlElement(ElementName = "ArriveId", Namespace = "http://services.agresso.com/schema/ABWTransaction/2011/11/14")]
        public long? ArriveId { get; set; }
        [XmlElement(ElementName = "Commitment", Namespace = "http://services.agresso.com/schema/ABWTransaction/2011/11/14")]
        public string Commitment { get; set; }
        [XmlElement(ElementName = "OrderNo", Namespace = "http://services.agresso.com/schema/ABWTransaction/2011/11/14")]
        public long? OrderNo { get; set; }
        [XmlElement(ElementName = "IntruleId", Namespace = "http://services.agresso.com/schema/ABWSchemaLib/2011/11/14")]
        public string IntruleId { get; set; }
        [XmlElement(ElementName = "PayTemplate", Namespace = "http://services.agresso.com/schema/ABWTransaction/2011/11/14")]
        public string PayTemplate { get; set; }
        /// <summary>
        /// SundryInfo is a nested object. When it is null the whole element is left out; when it is
        /// set, its own attributes decide the inner layout.
        /// </summary>
        [XmlElement(ElementName = "SundryInfo", Namespace = "http://services.agresso.com/schema/ABWTransaction/2011/11/14")]
        public SundryInfo SundryInfo { get; set; }
        [XmlElement(ElementName = "OrigReference", Namespace = "http://services.agresso.com/schema/ABWTransaction/2011/11/14")]
        public int? OrigReference { get; set; }
        [XmlElement(ElementName = "ArrivalDate", Namespace = "http://services.agresso.com/schema/ABWTransaction/2011/11/14")]
        public string ArrivalDate { get; set; }
        [XmlElement(ElementName = "PayCurrency", Namespace = "http://services.agresso.com/schema/ABWTransaction/2011/11/14")]
        public string PayCurrency { get; set; }
        [XmlElement(ElementName = "ComplaintCode", Namespace = "http://services.agresso.com/schema/ABWTransaction/2011/11/14")]
        public string ComplaintCode { get; set; }
        [XmlElement(ElementName = "ComplaintDate", Namespace = "http://services.agresso.com/schema/ABWTransaction/2011/11/14")]
        public string ComplaintDate { get; set; }
        /// <summary>
        /// These seven methods match the seven nullable value-type properties one to one. Any new
        /// nullable number needs a method named ShouldSerialize plus the exact property name, or
        /// XmlSerializer applies its own null handling to it.
        /// </summary>
        public bool ShouldSerializeDiscount() {
            return Discount.HasValue;
        }
        public bool ShouldSerializePayFlag() {
            return PayFlag.HasValue;
        }
        public bool ShouldSerializeVoucherRef() {
            return VoucherRef.HasValue;
        }
        public bool ShouldSerializeSequenceNo() {
            return SequenceNo.HasValue;
        }
        public bool ShouldSerializeArriveId() {
            return ArriveId.HasValue;
        }
        public bool ShouldSerializeOrderNo() {
            return OrderNo.HasValue;
        }
        public bool ShouldSerializeOrigReference() {
            return OrigReference.HasValue;
        }
    }
}
