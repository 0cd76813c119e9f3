/*
 * Models the invoice order header for the XML serializer: control, type and status fields, dates,
 * free texts, currency and payment data, optional numeric references, and nested party, delivery,
 * reference-code, bespoke and attachment objects. Each member's attribute picks its element
 * namespace, either the type's own or a second one. The constructor builds every nested object, so
 * callers can fill nested fields without null checks. The ShouldSerialize methods keep unset
 * optional values out of the output.
 */
using System.Collections.Generic;
using System.Xml.Serialization;

namespace GalleVik.Export.Models.Invoice
{
    [XmlType(Namespace = "http://services.agresso.com/schema/ABWOrder/2011/11/14")]
    public class Header
    {
        [XmlElement(ElementName = "InvoiceControl", Namespace = "http://services.agresso.com/schema/ABWOrder/2011/11/14")]
        public string InvoiceControl { get; set; }
        [XmlElement(ElementName = "OrderType", Namespace = "http://services.agresso.com/schema/ABWOrder/2011/11/14")]
        public string OrderType { get; set; }
        /// <summary>
        /// Status, like several members below, is written in the second namespace, so changing that
        /// namespace changes the element's qualified name.
        /// </summary>
        [XmlElement(ElementName = "Status", Namespace = "http://services.agresso.com/schema/ABWSchemaLib/2011/11/14")]
        public string Status { get; set; }
        /// <summary>
        /// Dates are carried as strings, so their format is whatever the caller supplies; OrderDate
        /// is written whenever it is non-null, even when it is empty.
        /// </summary>
        [XmlElement(ElementName = "OrderDate", Namespace = "http://services.agresso.com/schema/ABWOrder/2011/11/14")]
        public string OrderDate { get; set; }
        /// <summary>
        /// ExtOrderRef and ExtOrderId name no namespace, so they take the serializer's default
        /// instead of either namespace given on the other members.
        /// </summary>
        [XmlElement(ElementName = "ExtOrderRef")]
        public string ExtOrderRef { get; set; }
        [XmlElement(ElementName = "ExtOrderId")]
        public string ExtOrderId { get; set; }
        [XmlElement(ElementName = "ObsDate", Namespace = "http://services.agresso.com/schema/ABWOrder/2011/11/14")]
        public string ObsDate { get; set; }
        [XmlElement(ElementName = "ContractId", Namespace = "http://services.agresso.com/schema/ABWSchemaLib/2011/11/14")]
        public string ContractId { get; set; }
        [XmlElement(ElementName = "HeaderText", Namespace = "http://services.agresso.com/schema/ABWOrder/2011/11/14")]
        public string HeaderText { get; set; }
        [XmlElement(ElementName = "FooterText", Namespace = "http://services.agresso.com/schema/ABWOrder/2011/11/14")]
        public string FooterText { get; set; }
        [XmlElement(ElementName = "Text1", Namespace = "http://services.agresso.com/schema/ABWSchemaLib/2011/11/14")]
        public string Text1 { get; set; }
        [XmlElement(ElementName = "Text2", Namespace = "http://services.agresso.com/schema/ABWSchemaLib/2011/11/14")]
        public string Text2 { get; set; }
        [XmlElement(ElementName = "Text3", Namespace = "http://services.agresso.com/schema/ABWSchemaLib/2011/11/14")]
        public string Text3 { get; set; }
        [XmlElement(ElementName = "Text4", Namespace = "http://services.agresso.com/schema/ABWSchemaLib/2011/11/14")]
        public string Text4 { get; set; }
        [XmlElement(ElementName = "Currency", Namespace = "http://services.agresso.com/schema/ABWSchemaLib/2011/11/14")]
        public string Currency { get; set; }
        /// <summary>
        /// ExchRate is nullable, so an unknown rate can be omitted; ShouldSerializeExchRate drops
        /// the element while it is null.
        /// </summary>
        [XmlElement(ElementName = "ExchRate", Namespace = "http://services.agresso.com/schema/ABWOrder/2011/11/14")]
        public float? ExchRate { get; set; }
        [XmlElement(ElementName = "PayTerms", Namespace = "http://services.agresso.com/schema/ABWSchemaLib/2011/11/14")]
        public string PayTerms { get; set; }
        [XmlElement(ElementName = "PayTermsDescr", Namespace = "http://services.agresso.com/schema/ABWSchemaLib/2011/11/14")]
        public string PayTermsDescr { get; set; }
        [XmlElement(ElementName = "PayMethod", Namespace = "http://services.agresso.com/schema/ABWSchemaLib/2011/11/14")]
        public string PayMethod { get; set; }
        /// <summary>
        /// TemplateId, VoucherRef and SequenceRef are each left out while null by their own
        /// ShouldSerialize method.
        /// </summary>
        [XmlElement(ElementName = "TemplateId", Namespace = "http://services.agresso.com/schema/ABWSchemaLib/2011/11/14")]
        public int? TemplateId { get; set; }
        [XmlElement(ElementName = "VoucherRef", Namespace = "http://services.agresso.com/schema/ABWSchemaLib/2011/11/14")]
        public int? VoucherRef { get; set; }
        [XmlElement(ElementName = "SequenceRef", Namespace = "http://services.agresso.com/schema/ABWSchemaLib/2011/11/14")]
        public int? SequenceRef { get; set; }
        [XmlElement(ElementName = "ClientRef", Namespace = "http://services.agresso.com/schema/ABWOrder/2011/11/14")]
        public string ClientRef { get; set; }
        [XmlElement(ElementName = "Seller", Namespace = "http://services.agresso.com/schema/ABWOrder/2011/11/14")]
        public Seller Seller { get; set; }
        [XmlElement(ElementName = "Buyer", Namespace = "http://services.agresso.com/schema/ABWOrder/2011/11/14")]
        public Buyer Buyer { get; set; }
        [XmlElement(ElementName = "DeliveryInfo", Namespace = "http://services.agresso.com/schema/ABWOrder/2011/11/14")]
        public DeliveryInfo DeliveryInfo { get; set; }
        [XmlElement(ElementName = "ShipTo", Namespace = "http://services.agresso.com/schema/ABWOrder/2011/11/14")]
        public ShipTo ShipTo { get; set; }
        [XmlElement(ElementName = "BillTo", Namespace = "http://services.agresso.com/schema/ABWOrder/2011/11/14")]
        public BillTo BillTo { get; set; }
        /// <summary>
        /// Each code becomes a ReferenceCode element in this type's namespace. DetailInfo writes
        /// the same type in the other namespace, because the property's attribute sets the element
        /// namespace.
        /// </summary>
        [XmlElement(ElementName = "ReferenceCode", Namespace = "http://services.agresso.com/schema/ABWOrder/2011/11/14")]
        public List<ReferenceCode> ReferenceCode { get; set; }
        [XmlElement(ElementName = "Bespoke", Namespace = "http://services.agresso.com/schema/ABWSchemaLib/2011/11/14")]
        public Bespoke Bespoke { get; set; }
        [XmlElement(ElementName = "Documents", Namespace = "http://services.agresso.com/schema/ABWSchemaLib/2011/11/14")]
        public Documents Documents { get; set; }

        /// <summary>
        /// Because every nested object exists from the start, Seller, Buyer, DeliveryInfo, ShipTo,
        /// BillTo, Bespoke and Documents are written even when nothing in them was set, unless a
        /// caller sets them to null. The empty list writes no ReferenceCode elements.
        /// </summary>
        public Header()
        {
            Seller = new Seller();
            Buyer = new Buyer();
            DeliveryInfo = new DeliveryInfo();
            ShipTo = new ShipTo();
            BillTo = new BillTo();
            ReferenceCode = new List<ReferenceCode>();
            Bespoke = new Bespoke();
            Documents = new Documents();
        }

        /// <summary>
        /// A null or an empty ObsDate is left out, whereas an empty OrderDate above would still be
        /// written.
        /// </summary>
        public bool ShouldSerializeObsDate()
        {
            return !string.IsNullOrEmpty(ObsDate);
        }
        public bool ShouldSerializeTemplateId()
        {
            return TemplateId.HasValue;
        }
        public bool ShouldSerializeVoucherRef()
        {
            return VoucherRef.HasValue;
        }
        public bool ShouldSerializeSequenceRef()
        {
            return SequenceRef.HasValue;
        }
        public bool ShouldSerializeExchRate()
        {
            return ExchRate.HasValue;
        }
    }
}
