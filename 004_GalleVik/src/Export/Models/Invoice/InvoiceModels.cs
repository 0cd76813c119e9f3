/*
 * Describes an order document as an object graph that XmlSerializer writes. ABWOrder is the root:
 * it carries an Order element and a schemaLocation attribute. The other classes are element types
 * that nest inside one another. Buyer and BillTo each hold an AddressInfo, Buyer holds
 * BuyerReferences, and Detail holds a Delivery, a DetailInfo and lists of ProductSpecification and
 * Bespoke entries. Attributes on each property fix its element name and its XML namespace, which
 * switches per element between the order namespace and the schema-library namespace. Optional
 * values drop out of the output through ShouldSerialize{Property} methods, which the serializer
 * checks before writing a property. Constructors pre-create nested objects and lists, so callers
 * can assign deep values without null checks.
 */
using System.Collections.Generic;
using System.Linq;

namespace GalleVik.Export.Models.Invoice
{
    /// <summary>
    /// Root object of the order document. It has no XmlRoot attribute, so the serializer takes the
    /// root element name from the class name unless the caller's serializer setup overrides it.
    /// </summary>
    public class ABWOrder
    {
        [System.Xml.Serialization.XmlElement(ElementName = "Order", Namespace = "http://services.agresso.com/schema/ABWOrder/2011/11/14")]
        public Order Order { get; set; }

        /// <summary>
        /// Bound to the XML Schema instance namespace, so this is written as the standard
        /// schemaLocation attribute rather than as an element of the order.
        /// </summary>
        [System.Xml.Serialization.XmlAttributeAttribute(AttributeName = "schemaLocation", Namespace = "http://www.w3.org/2001/XMLSchema-instance")]
        public string schemaLocation { get; set; }

        public ABWOrder()
        {
            // Created up front so the root always writes an Order element and callers can fill it
            // in directly.
            this.Order = new Order();
            // The value is a whitespace-separated pair: the namespace of the Order element, then
            // the location of the XSD for it. Validators pair the two by position. If the first
            // part stops matching the namespace on the Order property, the schema no longer
            // applies to that element.
            this.schemaLocation = "http://services.agresso.com/schema/ABWOrder/2011/11/14 http://services.agresso.com/schema/ABWOrder/2011/11/14/ABWOrder.xsd";
        }
    }

    /// <summary>
    /// Shared address block, used by both Buyer and BillTo. Every property has a matching
    /// ShouldSerialize method, so null or empty values are left out. An instance with nothing set
    /// is written as an empty AddressInfo element.
    /// </summary>
    [System.Xml.Serialization.XmlTypeAttribute(Namespace = "http://services.agresso.com/schema/ABWSchemaLib/2011/11/14")]
    public class AddressInfo
    {
        [System.Xml.Serialization.XmlElement(ElementName = "Address", Namespace = "http://services.agresso.com/schema/ABWSchemaLib/2011/11/14")]
        public string Address { get; set; }

        [System.Xml.Serialization.XmlElement(ElementName = "Place", Namespace = "http://services.agresso.com/schema/ABWSchemaLib/2011/11/14")]
        public string Place { get; set; }

        [System.Xml.Serialization.XmlElement(ElementName = "Province", Namespace = "http://services.agresso.com/schema/ABWSchemaLib/2011/11/14")]
        public string Province { get; set; }
        /// <summary>
        /// The serializer pairs this method with Province purely by name, as ShouldSerialize plus
        /// the property name. If either name is renamed, the pairing is lost without any error and
        /// Province is written even when empty.
        /// </summary>
        public bool ShouldSerializeProvince()
        {
            return !string.IsNullOrEmpty(Province);
        }

        [System.Xml.Serialization.XmlElement(ElementName = "ZipCode", Namespace = "http://services.agresso.com/schema/ABWSchemaLib/2011/11/14")]
        public string ZipCode { get; set; }

        [System.Xml.Serialization.XmlElement(ElementName = "Country", Namespace = "http://services.agresso.com/schema/ABWSchemaLib/2011/11/14")]
        public string Country { get; set; }

        [System.Xml.Serialization.XmlElement(ElementName = "Email", Namespace = "http://services.agresso.com/schema/ABWSchemaLib/2011/11/14")]
        public string Email { get; set; }

        [System.Xml.Serialization.XmlElement(ElementName = "Phone", Namespace = "http://services.agresso.com/schema/ABWSchemaLib/2011/11/14")]
        public string Phone { get; set; }


        /// <summary>
        /// These methods sit away from their properties. Only the name pattern links them, not
        /// their position in the class. For example, Address = "" returns false here, so no Address
        /// element is written.
        /// </summary>
        public bool ShouldSerializeAddress()
        {
            return !string.IsNullOrEmpty(Address);
        }

        public bool ShouldSerializePlace()
        {
            return !string.IsNullOrEmpty(Place);
        }

        public bool ShouldSerializeZipCode()
        {
            return !string.IsNullOrEmpty(ZipCode);
        }

        public bool ShouldSerializeCountry()
        {
            return !string.IsNullOrEmpty(Country);
        }

        public bool ShouldSerializeEmail()
        {
            return !string.IsNullOrEmpty(Email);
        }

        public bool ShouldSerializePhone()
        {
            return !string.IsNullOrEmpty(Phone);
        }
    }

    /// <summary>
    /// Free-form extension entry, both fields optional. Detail holds these as a list, and each list
    /// item is written as its own Bespoke element.
    /// </summary>
    [System.Xml.Serialization.XmlTypeAttribute(Namespace = "http://services.agresso.com/schema/ABWSchemaLib/2011/11/14")]
    public class Bespoke
    {
        [System.Xml.Serialization.XmlElement(ElementName = "FreeText", Namespace = "http://services.agresso.com/schema/ABWSchemaLib/2011/11/14")]
        public string FreeText { get; set; }
        public bool ShouldSerializeFreeText()
        {
            return !string.IsNullOrEmpty(FreeText);
        }

        [System.Xml.Serialization.XmlElement(ElementName = "BespokeId", Namespace = "http://services.agresso.com/schema/ABWSchemaLib/2011/11/14")]
        public string BespokeId { get; set; }
        public bool ShouldSerializeBespokeId()
        {
            return !string.IsNullOrEmpty(BespokeId);
        }
    }

    /// <summary>
    /// The class sits in the order namespace, but its child elements are declared in the
    /// schema-library namespace. Changing either namespace changes the qualified element names the
    /// receiving schema sees.
    /// </summary>
    [System.Xml.Serialization.XmlTypeAttribute(Namespace = "http://services.agresso.com/schema/ABWOrder/2011/11/14")]
    public class BillTo
    {
        [System.Xml.Serialization.XmlElement(ElementName = "Name", Namespace = "http://services.agresso.com/schema/ABWSchemaLib/2011/11/14")]
        public string Name { get; set; }
        public bool ShouldSerializeName()
        {
            return !string.IsNullOrEmpty(Name);
        }

        [System.Xml.Serialization.XmlElement(ElementName = "AddressInfo", Namespace = "http://services.agresso.com/schema/ABWSchemaLib/2011/11/14")]
        public AddressInfo AddressInfo { get; set; }

        /// <summary>
        /// A new BillTo with nothing set is written with no Name element, because Name is null. It
        /// still gets an empty AddressInfo element, because that object always exists.
        /// </summary>
        public BillTo()
        {
            AddressInfo = new AddressInfo();
        }
    }

    /// <summary>
    /// Of the plain strings, only MainBuyerNo has a ShouldSerialize method. The others are left out
    /// only when null: an empty string is still written as an empty element.
    /// </summary>
    [System.Xml.Serialization.XmlTypeAttribute(Namespace = "http://services.agresso.com/schema/ABWOrder/2011/11/14")]
    public class Buyer
    {
        [System.Xml.Serialization.XmlElement(ElementName = "Name", Namespace = "http://services.agresso.com/schema/ABWSchemaLib/2011/11/14")]
        public string Name { get; set; }

        [System.Xml.Serialization.XmlElement(ElementName = "AddressInfo", Namespace = "http://services.agresso.com/schema/ABWSchemaLib/2011/11/14")]
        public AddressInfo AddressInfo { get; set; }

        [System.Xml.Serialization.XmlElement(ElementName = "CompRegNo", Namespace = "http://services.agresso.com/schema/ABWSchemaLib/2011/11/14")]
        public string CompRegNo { get; set; }

        [System.Xml.Serialization.XmlElement(ElementName = "VatRegNo", Namespace = "http://services.agresso.com/schema/ABWSchemaLib/2011/11/14")]
        public string VatRegNo { get; set; }

        [System.Xml.Serialization.XmlElement(ElementName = "EANCode", Namespace = "http://services.agresso.com/schema/ABWSchemaLib/2011/11/14")]
        public string EANCode { get; set; }

        [System.Xml.Serialization.XmlElement(ElementName = "BankAccount", Namespace = "http://services.agresso.com/schema/ABWSchemaLib/2011/11/14")]
        public string BankAccount { get; set; }

        [System.Xml.Serialization.XmlElement(ElementName = "BuyerNo", Namespace = "http://services.agresso.com/schema/ABWSchemaLib/2011/11/14")]
        public string BuyerNo { get; set; }

        [System.Xml.Serialization.XmlElement(ElementName = "MainBuyerNo", Namespace = "http://services.agresso.com/schema/ABWSchemaLib/2011/11/14")]
        public string MainBuyerNo { get; set; }
        public bool ShouldSerializeMainBuyerNo()
        {
            return !string.IsNullOrEmpty(MainBuyerNo);
        }

        [System.Xml.Serialization.XmlElement(ElementName = "BuyerReferences", Namespace = "http://services.agresso.com/schema/ABWOrder/2011/11/14")]
        public BuyerReferences BuyerReferences { get; set; }

        /// <summary>
        /// Both nested objects are created here, so their elements are always present in the output
        /// even if every child is left out.
        /// </summary>
        public Buyer()
        {
            AddressInfo = new AddressInfo();
            BuyerReferences = new BuyerReferences();
        }
    }

    /// <summary>
    /// Responsible and RequestedBy drop out when empty. Accountable has no such method, so ""
    /// produces an empty Accountable element and only null omits it.
    /// </summary>
    [System.Xml.Serialization.XmlTypeAttribute(Namespace = "http://services.agresso.com/schema/ABWOrder/2011/11/14")]
    public class BuyerReferences
    {
        [System.Xml.Serialization.XmlElement(ElementName = "Responsible", Namespace = "http://services.agresso.com/schema/ABWOrder/2011/11/14")]
        public string Responsible { get; set; }
        public bool ShouldSerializeResponsible()
        {
            return !string.IsNullOrEmpty(Responsible);
        }

        [System.Xml.Serialization.XmlElement(ElementName = "RequestedBy", Namespace = "http://services.agresso.com/schema/ABWOrder/2011/11/14")]
        public string RequestedBy { get; set; }
        public bool ShouldSerializeRequestedBy()
        {
            return !string.IsNullOrEmpty(RequestedBy);
        }

        [System.Xml.Serialization.XmlElement(ElementName = "Accountable", Namespace = "http://services.agresso.com/schema/ABWOrder/2011/11/14")]
        public string Accountable { get; set; }
    }


    /// <summary>
    /// Every field except Batch is optional through ShouldSerialize. Batch is written whenever it
    /// is non-null, including as an empty element for "".
    /// </summary>
    [System.Xml.Serialization.XmlTypeAttribute(Namespace = "http://services.agresso.com/schema/ABWOrder/2011/11/14")]
    public class Delivery
    {
        [System.Xml.Serialization.XmlElement(ElementName = "Warehouse", Namespace = "http://services.agresso.com/schema/ABWSchemaLib/2011/11/14")]
        public string Warehouse { get; set; }
        public bool ShouldSerializeWarehouse()
        {
            return !string.IsNullOrEmpty(Warehouse);
        }

        [System.Xml.Serialization.XmlElement(ElementName = "Location", Namespace = "http://services.agresso.com/schema/ABWSchemaLib/2011/11/14")]
        public string Location { get; set; }
        public bool ShouldSerializeLocation()
        {
            return !string.IsNullOrEmpty(Location);
        }

        [System.Xml.Serialization.XmlElement(ElementName = "Batch", Namespace = "http://services.agresso.com/schema/ABWSchemaLib/2011/11/14")]
        public string Batch { get; set; }

        [System.Xml.Serialization.XmlElement(ElementName = "SerialNo", Namespace = "http://services.agresso.com/schema/ABWSchemaLib/2011/11/14")]
        public string SerialNo { get; set; }
        public bool ShouldSerializeSerialNo()
        {
            return !string.IsNullOrEmpty(SerialNo);
        }

        /// <summary>
        /// Held as a string, so the serializer writes it unchanged. The caller has to produce
        /// whatever date format the schema expects.
        /// </summary>
        [System.Xml.Serialization.XmlElement(ElementName = "DelivDate", Namespace = "http://services.agresso.com/schema/ABWSchemaLib/2011/11/14")]
        public string DelivDate { get; set; }
        public bool ShouldSerializeDelivDate()
        {
            return !string.IsNullOrEmpty(DelivDate);
        }

        [System.Xml.Serialization.XmlElement(ElementName = "DelivDateDescr", Namespace = "http://services.agresso.com/schema/ABWSchemaLib/2011/11/14")]
        public string DelivDateDescr { get; set; }
        public bool ShouldSerializeDelivDateDescr()
        {
            return !string.IsNullOrEmpty(DelivDateDescr);
        }
    }

    /// <summary>
    /// Delivery terms and marking details. DelivTerms and DelivMethod have no ShouldSerialize
    /// method, so they are written whenever non-null.
    /// </summary>
    [System.Xml.Serialization.XmlTypeAttribute(Namespace = "http://services.agresso.com/schema/ABWOrder/2011/11/14")]
    public class DeliveryInfo
    {
        [System.Xml.Serialization.XmlElement(ElementName = "DelivDate", Namespace = "http://services.agresso.com/schema/ABWSchemaLib/2011/11/14")]
        public string DelivDate { get; set; }
        public bool ShouldSerializeDelivDate()
        {
            return !string.IsNullOrEmpty(DelivDate);
        }

        [System.Xml.Serialization.XmlElement(ElementName = "DelivDateDescr", Namespace = "http://services.agresso.com/schema/ABWSchemaLib/2011/11/14")]
        public string DelivDateDescr { get; set; }
        public bool ShouldSerializeDelivDateDescr()
        {
            return !string.IsNullOrEmpty(DelivDateDescr);
        }

        [System.Xml.Serialization.XmlElement(ElementName = "DelivTerms", Namespace = "http://services.agresso.com/schema/ABWSchemaLib/2011/11/14")]
        public string DelivTerms { get; set; }

        /// <summary>
        /// XmlElement on a list writes each string as a separate DelivTermsDescr sibling element,
        /// with no wrapper element. For example, ["Net", "Ex works"] yields two DelivTermsDescr
        /// elements, in list order.
        /// </summary>
        [System.Xml.Serialization.XmlElement(ElementName = "DelivTermsDescr", Namespace = "http://services.agresso.com/schema/ABWSchemaLib/2011/11/14")]
        public List<string> DelivTermsDescr { get; set; }
        public bool ShouldSerializeDelivTermsDescr()
        {
            // Returns false for an empty list, so a DeliveryInfo with no terms writes no
            // DelivTermsDescr element at all.
            return DelivTermsDescr.Any();
        }

        [System.Xml.Serialization.XmlElement(ElementName = "DelivMethod", Namespace = "http://services.agresso.com/schema/ABWSchemaLib/2011/11/14")]
        public string DelivMethod { get; set; }

        [System.Xml.Serialization.XmlElement(ElementName = "DelivAttention", Namespace = "http://services.agresso.com/schema/ABWSchemaLib/2011/11/14")]
        public string DelivAttention { get; set; }
        public bool ShouldSerializeDelivAttention()
        {
            return !string.IsNullOrEmpty(DelivAttention);
        }

        [System.Xml.Serialization.XmlElement(ElementName = "MarkAddr", Namespace = "http://services.agresso.com/schema/ABWSchemaLib/2011/11/14")]
        public string MarkAddr { get; set; }
        public bool ShouldSerializeMarkAddrn()
        {
            return !string.IsNullOrEmpty(MarkAddr);
        }

        [System.Xml.Serialization.XmlElement(ElementName = "MarkAttention", Namespace = "http://services.agresso.com/schema/ABWSchemaLib/2011/11/14")]
        public string MarkAttention { get; set; }
        public bool ShouldSerializeMarkAttention()
        {
            return !string.IsNullOrEmpty(MarkAttention);
        }

        [System.Xml.Serialization.XmlElement(ElementName = "MarkCtryCd", Namespace = "http://services.agresso.com/schema/ABWSchemaLib/2011/11/14")]
        public string MarkCtryCd { get; set; }
        public bool ShouldSerializeMarkCtryCd()
        {
            return !string.IsNullOrEmpty(MarkCtryCd);
        }

        public DeliveryInfo()
        {
            // Created here so ShouldSerializeDelivTermsDescr can call Any() on the list and
            // callers can Add terms without creating the list first.
            DelivTermsDescr = new List<string>();
        }
    }

    /// <summary>
    /// One order line. LineNo is a plain int, so it is always written and comes out as 0 if never
    /// set. The nullable numbers are left out when they have no value.
    /// </summary>
    [System.Xml.Serialization.XmlTypeAttribute(Namespace = "http://services.agresso.com/schema/ABWOrder/2011/11/14")]
    public class Detail
    {
        [System.Xml.Serialization.XmlElement(ElementName = "LineNo", Namespace = "http://services.agresso.com/schema/ABWOrder/2011/11/14")]
        public int LineNo { get; set; }

        [System.Xml.Serialization.XmlElement(ElementName = "Status", Namespace = "http://services.agresso.com/schema/ABWSchemaLib/2011/11/14")]
        public string Status { get; set; }

        /// <summary>
        /// BuyerProductCode, BuyerProductDescr and UnitCode have no ShouldSerialize method, so they
        /// are written whenever non-null.
        /// </summary>
        [System.Xml.Serialization.XmlElement(ElementName = "BuyerProductCode", Namespace = "http://services.agresso.com/schema/ABWOrder/2011/11/14")]
        public string BuyerProductCode { get; set; }

        [System.Xml.Serialization.XmlElement(ElementName = "BuyerProductDescr", Namespace = "http://services.agresso.com/schema/ABWOrder/2011/11/14")]
        public string BuyerProductDescr { get; set; }

        [System.Xml.Serialization.XmlElement(ElementName = "SellerProductCode", Namespace = "http://services.agresso.com/schema/ABWOrder/2011/11/14")]
        public string SellerProductCode { get; set; }
        public bool ShouldSerializeSellerProductCode()
        {
            return !string.IsNullOrEmpty(SellerProductCode);
        }

        [System.Xml.Serialization.XmlElement(ElementName = "SellerProductDescr", Namespace = "http://services.agresso.com/schema/ABWOrder/2011/11/14")]
        public string SellerProductDescr { get; set; }
        public bool ShouldSerializeSellerSellerProductDescr()
        {
            return !string.IsNullOrEmpty(SellerProductDescr);
        }


        [System.Xml.Serialization.XmlElement(ElementName = "UnitCode", Namespace = "http://services.agresso.com/schema/ABWOrder/2011/11/14")]
        public string UnitCode { get; set; }

        [System.Xml.Serialization.XmlElement(ElementName = "UnitDescr", Namespace = "http://services.agresso.com/schema/ABWOrder/2011/11/14")]
        public string UnitDescr { get; set; }
        public bool ShouldSerializeUnitDescr()
        {
            return !string.IsNullOrEmpty(UnitDescr);
        }

        [System.Xml.Serialization.XmlElement(ElementName = "EANCode", Namespace = "http://services.agresso.com/schema/ABWSchemaLib/2011/11/14")]
        public string EANCode { get; set; }
        public bool ShouldSerializeEANCode()
        {
            return !string.IsNullOrEmpty(EANCode);
        }

        /// <summary>
        /// float? rather than float, so "not set" can be told apart from zero. Quantity = 0 has a
        /// value and is written as 0, while null leaves the element out.
        /// </summary>
        [System.Xml.Serialization.XmlElement(ElementName = "Quantity", Namespace = "http://services.agresso.com/schema/ABWOrder/2011/11/14")]
        public float? Quantity { get; set; }
        public bool ShouldSerializeQuantity()
        {
            return Quantity.HasValue;
        }

        /// <summary>
        /// Price, Discount and LineTotal are decimal while Quantity and DiscountPct are float. Keep
        /// that split when mapping values in, since changing a type changes how the number is
        /// formatted in the XML.
        /// </summary>
        [System.Xml.Serialization.XmlElement(ElementName = "Price", Namespace = "http://services.agresso.com/schema/ABWOrder/2011/11/14")]
        public decimal? Price { get; set; }
        public bool ShouldSerializePrice()
        {
            return Price.HasValue;
        }

        [System.Xml.Serialization.XmlElement(ElementName = "DiscountPct", Namespace = "http://services.agresso.com/schema/ABWSchemaLib/2011/11/14")]
        public float? DiscountPct { get; set; }
        public bool ShouldSerializeDiscountPct()
        {
            return DiscountPct.HasValue;
        }

        [System.Xml.Serialization.XmlElement(ElementName = "Discount", Namespace = "http://services.agresso.com/schema/ABWSchemaLib/2011/11/14")]
        public decimal? Discount { get; set; }
        public bool ShouldSerializeDiscount()
        {
            return Discount.HasValue;
        }

        [System.Xml.Serialization.XmlElement(ElementName = "LineTotal", Namespace = "http://services.agresso.com/schema/ABWOrder/2011/11/14")]
        public decimal? LineTotal { get; set; }
        public bool ShouldSerializeLineTotal()
        {
            return LineTotal.HasValue;
        }

        [System.Xml.Serialization.XmlElement(ElementName = "ContractId", Namespace = "http://services.agresso.com/schema/ABWSchemaLib/2011/11/14")]
        public string ContractId { get; set; }
        public bool ShouldSerializeContractId()
        {
            return !string.IsNullOrEmpty(ContractId);
        }

        [System.Xml.Serialization.XmlElement(ElementName = "PayTemplate", Namespace = "http://services.agresso.com/schema/ABWSchemaLib/2011/11/14")]
        public string PayTemplate { get; set; }
        public bool ShouldSerializePayTemplate()
        {
            return !string.IsNullOrEmpty(PayTemplate);
        }

        [System.Xml.Serialization.XmlElement(ElementName = "DetailInfo", Namespace = "http://services.agresso.com/schema/ABWOrder/2011/11/14")]
        public DetailInfo DetailInfo { get; set; }

        /// <summary>
        /// Each item becomes a separate ProductSpecification element. An empty list writes nothing.
        /// </summary>
        [System.Xml.Serialization.XmlElement(ElementName = "ProductSpecification", Namespace = "http://services.agresso.com/schema/ABWSchemaLib/2011/11/14")]
        public List<ProductSpecification> ProductSpecification { get; set; }

        [System.Xml.Serialization.XmlElement(ElementName = "Delivery", Namespace = "http://services.agresso.com/schema/ABWOrder/2011/11/14")]
        public Delivery Delivery { get; set; }

        /// <summary>
        /// Each Bespoke item is written as its own element in the schema-library namespace. An
        /// empty list produces no Bespoke element.
        /// </summary>
        [System.Xml.Serialization.XmlElement(ElementName = "Bespoke", Namespace = "http://services.agresso.com/schema/ABWSchemaLib/2011/11/14")]
        public List<Bespoke> Bespoke { get; set; }

        /// <summary>
        /// The two single objects are pre-created, so a Detail always writes Delivery and
        /// DetailInfo elements. The two lists start empty and add nothing to the output until
        /// filled.
        /// </summary>
        public Detail()
        {
            Bespoke = new List<Bespoke>();
            ProductSpecification = new List<ProductSpecification>();
            Delivery = new Delivery();
            DetailInfo = new DetailInfo();
        }
    }
}
