/*
 * Describes one supplier record read from XML under the root AgressoQE, with each string property
 * bound to a child element. MapTo names the target columns. For address, name and e-mail it also
 * passes a pattern, a replacement and two numbers.
 */
using JalraTor.EntityFramework.Mapping;
using System.Xml.Serialization;

namespace GalleVik.Import.Models
{
    [XmlRoot(ElementName = "AgressoQE")]
    public class Supplier
    {
        [XmlElement(ElementName = "_recno")]
        public string _recno { get; set; }

        [XmlElement(ElementName = "_section")]
        public string _section { get; set; }

        [XmlElement(ElementName = "tab")]
        public string Tab { get; set; }

        [XmlElement(ElementName = "address")]
        [MapTo("str_mailing_address", false, @"\s+", " ", -1, 35)]
        public string Address { get; set; }

        [XmlElement(ElementName = "apar_gr_id")]
        public string Apar_gr_id { get; set; }

        [XmlElement(ElementName = "apar_id")]
        [MapTo("str_number", true)]
        public string Apar_id { get; set; }

        [XmlElement(ElementName = "apar_name")]
        [MapTo("str_name", false, "", "", -1, 50)]
        public string Apar_name { get; set; }

        [XmlElement(ElementName = "comp_reg_no")]
        [MapTo("str_organisation_number")]
        public string Comp_reg_no { get; set; }

        [XmlElement(ElementName = "e_mail")]
        [MapTo("str_email", false, @",\s+|\s+", ",", -1, 70)]
        public string E_mail { get; set; }

        [XmlElement(ElementName = "last_update")]
        public string Last_update { get; set; }

        [XmlElement(ElementName = "place")]
        [MapTo("str_city")]
        public string Place { get; set; }

        [XmlElement(ElementName = "telephone_1")]
        [MapTo("str_telephone")]
        public string Telephone_1 { get; set; }

        [XmlElement(ElementName = "zip_code")]
        [MapTo("str_zipcode")]
        public string Zip_code { get; set; }
    }
}
