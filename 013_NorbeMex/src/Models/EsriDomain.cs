/*
 * Domain definition, either a list of coded values or a numeric range held as a list of doubles.
 */
using System.Collections.Generic;

namespace NorbeMex.Models
{
    public class EsriDomain
    {
        public string type { get; set; }
        public string name { get; set; }
        public string description { get; set; }
        public List<double> range { get; set; }
        public List<EsriCodeValue> codedValues { get; set; }
        public bool IsEmpty { get; set; }
    }
}
