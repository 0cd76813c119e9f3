/*
 * Root element of an exported XML transaction batch: an interface name, a batch id, a report
 * client and a list of vouchers. Each element is placed in either the transaction namespace or the
 * schema-library namespace, as its attribute says.
 */
using System.Collections.Generic;
using System.Xml.Serialization;

namespace GalleVik.Export.Models.Timereport {
    public class ABWTransaction {
        [XmlElement(ElementName = "Interface", Namespace = "http://services.agresso.com/schema/ABWTransaction/2011/11/14")]
        public string Interface { get; set; }
        [XmlElement(ElementName = "BatchId", Namespace = "http://services.agresso.com/schema/ABWSchemaLib/2011/11/14")]
        public string BatchId { get; set; }
        [XmlElement(ElementName = "ReportClient", Namespace = "http://services.agresso.com/schema/ABWSchemaLib/2011/11/14")]
        public string ReportClient { get; set; }
        [XmlElement(ElementName = "Voucher", Namespace = "http://services.agresso.com/schema/ABWTransaction/2011/11/14")]
        public List<Voucher> Voucher { get; set; }

        /* * * * * * * * * * 
         * Namespace stuffs 
         * * * * * * * * * * */
        [XmlAttribute(AttributeName = "schemaLocation", Namespace = "http://www.w3.org/2001/XMLSchema-instance")]
        public string SchemaLocation { get; set; }

        /// <summary>
        /// Starts with an empty voucher list, so callers can Add without a null check. It also
        /// presets the xsi:schemaLocation attribute, which pairs the transaction namespace with its
        /// XSD.
        /// </summary>
        public ABWTransaction() {
            this.Voucher = new List<Voucher>();

            //Add namespace schema
            SchemaLocation = "http://services.agresso.com/schema/ABWTransaction/2011/11/14 http://services.agresso.com/schema/ABWTransaction/2011/11/14/ABWTransaction.xsd";
        }
    }
}
