using System.Xml.Serialization;

namespace JalraTor.EntityFramework.Export.Models.Workorder
{
    /// <summary>
    /// A work order as queued in external_sync.str_data (workorderview columns). With no XmlRoot,
    /// the root element is named after the class. All values are kept as text.
    /// </summary>
    public class Workorder
    {
        [XmlElement(ElementName = "id")]
        public string Id { get; set; }
        [XmlElement(ElementName = "str_no")]
        public string Str_no { get; set; }
        [XmlElement(ElementName = "int_manager")]
        public string Int_manager { get; set; }
        [XmlElement(ElementName = "str_workingsite")]
        public string Str_workingsite { get; set; }
        [XmlElement(ElementName = "time_modified")]
        public string Time_modified { get; set; }
        [XmlElement(ElementName = "time_created")]
        public string Time_created { get; set; }
        [XmlElement(ElementName = "int_status")]
        public string Int_status { get; set; }
        [XmlElement(ElementName = "int_custom2")]
        public string Int_custom2 { get; set; }
        [XmlElement(ElementName = "int_custom3")]
        public string Int_custom3 { get; set; }
        [XmlElement(ElementName = "int_custom5")]
        public string Int_custom5 { get; set; }
        [XmlElement(ElementName = "str_project")]
        public string Str_project { get; set; }
    }
}
