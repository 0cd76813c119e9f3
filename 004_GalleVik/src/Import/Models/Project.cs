/*
 * Describes one project record read from XML under the root AgressoQE, with each property bound to
 * the child element named in its attribute. Every value stays a string, so deserialization
 * converts no types. Properties marked MapTo name a target column, and the rest are read but have
 * no target.
 */
using JalraTor.EntityFramework.Mapping;
using System.ComponentModel;
using System.Xml.Serialization;

namespace GalleVik.Import.Models
{
    /// <summary>
    /// Supplier declares the same root element name, so the root alone does not tell the two record
    /// kinds apart.
    /// </summary>
    [XmlRoot(ElementName = "AgressoQE")]
    public class Project
    {
        [XmlElement(ElementName = "_recno")]
        public string _recno { get; set; }

        [XmlElement(ElementName = "_section")]
        public string _section { get; set; }

        [XmlElement(ElementName = "tab")]
        public string Tab { get; set; }

        [XmlElement(ElementName = "attribute_id")]
        public string Attribute_id { get; set; }

        [XmlElement(ElementName = "description")]
        [MapTo("str_name")]
        public string Description { get; set; }

        [XmlElement(ElementName = "dim_value")]
        [MapTo("str_code_of_project", true)]
        public string Dim_value { get; set; }

        [XmlElement(ElementName = "last_update")]
        public string Last_update { get; set; }

        [XmlElement(ElementName = "period_from")]
        [MapTo("str_date_of_beginning")]
        public string Period_from { get; set; }

        [XmlElement(ElementName = "period_to")]
        [MapTo("str_date_of_end")]
        public string Period_to { get; set; }

        [XmlElement(ElementName = "rel_value")]
        public string Rel_value { get; set; }

        [XmlElement(ElementName = "status")]
        public string Status { get; set; }

        [XmlElement(ElementName = "user_id")]
        public string User_id { get; set; }

        [XmlElement(ElementName = "value_1")]
        public string Value_1 { get; set; }

        [XmlElement(ElementName = "wf_state")]
        public string Wf_state { get; set; }

        [XmlElement(ElementName = "customer")]
        [MapTo("str_customer_number")]
        public string Customer { get; set; }
    }
}
