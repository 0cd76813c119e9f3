/*
 * Describes the selling party of an invoice order: name, address, registration and VAT numbers,
 * EAN code, bank account, seller numbers and references. The constructor creates SellerReferences
 * and AddressInfo, so both can be filled in place and are written even when left blank. The three
 * ShouldSerialize methods drop identifiers that are null or empty.
 */
using System.Xml.Serialization;

namespace GalleVik.Export.Models.Invoice
{
    [XmlType(Namespace = "http://services.agresso.com/schema/ABWOrder/2011/11/14")]
    public class Seller
    {
        [XmlElement(ElementName = "Name", Namespace = "http://services.agresso.com/schema/ABWSchemaLib/2011/11/14")]
        public string Name { get; set; }
        [XmlElement(ElementName = "AddressInfo", Namespace = "http://services.agresso.com/schema/ABWSchemaLib/2011/11/14")]
        public AddressInfo AddressInfo { get; set; }
        [XmlElement(ElementName = "CompRegNo", Namespace = "http://services.agresso.com/schema/ABWSchemaLib/2011/11/14")]
        public string CompRegNo { get; set; }
        [XmlElement(ElementName = "VatRegNo", Namespace = "http://services.agresso.com/schema/ABWSchemaLib/2011/11/14")]
        public string VatRegNo { get; set; }
        [XmlElement(ElementName = "EANCode", Namespace = "http://services.agresso.com/schema/ABWSchemaLib/2011/11/14")]
        public string EANCode { get; set; }
        [XmlElement(ElementName = "BankAccount", Namespace = "http://services.agresso.com/schema/ABWSchemaLib/2011/11/14")]
        public string BankAccount { get; set; }
        [XmlElement(ElementName = "SellerNo", Namespace = "http://services.agresso.com/schema/ABWSchemaLib/2011/11/14")]
        public string SellerNo { get; set; }
        /// <summary>
        /// MainSellerNo and SellerReferences use the type's own namespace, unlike the members
        /// above.
        /// </summary>
        [XmlElement(ElementName = "MainSellerNo", Namespace = "http://services.agresso.com/schema/ABWOrder/2011/11/14")]
        public string MainSellerNo { get; set; }
        [XmlElement(ElementName = "SellerReferences", Namespace = "http://services.agresso.com/schema/ABWOrder/2011/11/14")]
        public SellerReferences SellerReferences { get; set; }

        public Seller()
        {
            // Setting either object to null after construction removes its element from the
            // output.
            SellerReferences = new SellerReferences();
            AddressInfo = new AddressInfo();
        }
        /// <summary>
        /// An EANCode of "" is skipped, as is null; CompRegNo and VatRegNo have no such check, so
        /// an empty string there is written as an empty element.
        /// </summary>
        public bool ShouldSerializeEANCode()
        {
            return !string.IsNullOrEmpty(EANCode);
        }
        public bool ShouldSerializeSellerNo()
        {
            return !string.IsNullOrEmpty(SellerNo);
        }
        public bool ShouldSerializeMainSellerNo()
        {
            return !string.IsNullOrEmpty(MainSellerNo);
        }
    }
}
