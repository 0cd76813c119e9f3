/*
 * Delivery party for the invoice: a name and an EAN code that are dropped when null or empty, and
 * an address object created up front so its element is always written.
 */
using System.Xml.Serialization;

namespace GalleVik.Export.Models.Invoice
{
    [XmlType(Namespace = "http://services.agresso.com/schema/ABWOrder/2011/11/14")]
    public class ShipTo
    {
        [XmlElement(ElementName = "Name", Namespace = "http://services.agresso.com/schema/ABWSchemaLib/2011/11/14")]
        public string Name { get; set; }
        [XmlElement(ElementName = "EANCode", Namespace = "http://services.agresso.com/schema/ABWSchemaLib/2011/11/14")]
        public string EANCode { get; set; }
        [XmlElement(ElementName = "AddressInfo", Namespace = "http://services.agresso.com/schema/ABWSchemaLib/2011/11/14")]
        public AddressInfo AddressInfo { get; set; }

        /// <summary>
        /// A ShipTo that has only its address filled in therefore serializes as just AddressInfo,
        /// as long as Name and EANCode stay empty.
        /// </summary>
        public ShipTo()
        {
            AddressInfo = new AddressInfo();
        }

        public bool ShouldSerializeEANCode()
        {
            return !string.IsNullOrEmpty(EANCode);
        }
        public bool ShouldSerializeName()
        {
            return !string.IsNullOrEmpty(Name);
        }
    }
}
