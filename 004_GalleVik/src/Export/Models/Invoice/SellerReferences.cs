/*
 * Holds the responsible and salesman codes under Seller; with no constructor or ShouldSerialize
 * methods, each string is written unless it is null.
 */
using System.Xml.Serialization;

namespace GalleVik.Export.Models.Invoice
{
    [XmlType(Namespace = "http://services.agresso.com/schema/ABWOrder/2011/11/14")]
    public class SellerReferences
    {
        [XmlElement(ElementName = "Responsible", Namespace = "http://services.agresso.com/schema/ABWOrder/2011/11/14")]
        public string Responsible { get; set; }
        [XmlElement(ElementName = "SalesMan", Namespace = "http://services.agresso.com/schema/ABWOrder/2011/11/14")]
        public string SalesMan { get; set; }
    }
}
