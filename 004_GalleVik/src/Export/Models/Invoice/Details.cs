/*
 * Wraps the detail lines. Each Detail entry is written as its own element directly inside Details,
 * and the constructor's empty list writes none until lines are added.
 */
using System.Collections.Generic;
using System.Xml.Serialization;

namespace GalleVik.Export.Models.Invoice
{
    [XmlType(Namespace = "http://services.agresso.com/schema/ABWOrder/2011/11/14")]
    public class Details
    {
        [XmlElement(ElementName = "Detail", Namespace = "http://services.agresso.com/schema/ABWOrder/2011/11/14")]
        public List<Detail> Detail { get; set; }

        public Details()
        {
            Detail = new List<Detail>();
        }
    }
}
