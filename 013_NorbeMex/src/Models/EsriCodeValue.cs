/*
 * One coded value of a domain: a display name, a code of any type, and a selection flag.
 */
namespace NorbeMex.Models
{
    public class EsriCodeValue
    {
        public string name { get; set; }
        public object code { get; set; }
        public bool IsSelected { get; set; }
    }
}
