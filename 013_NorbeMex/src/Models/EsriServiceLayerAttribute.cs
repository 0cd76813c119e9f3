/*
 * Attribute description of a service layer: its name, type, alias, constraints, an optional domain
 * and localized names.
 */
using System.Collections.Generic;

namespace NorbeMex.Models
{
    public class EsriServiceLayerAttribute
    {
        public string name { get; set; }
        public string type { get; set; }
        public string alias { get; set; }
        public bool required { get; set; }
        public bool editable { get; set; }
        public double length { get; set; }
        public EsriDomain domain { get; set; }
        public bool nullable { get; set; }

        /// <summary>
        /// Tag is an untyped object slot for arbitrary data.
        /// </summary>
        public object Tag { get; set; }

        /// <summary>
        /// Localized names keyed by string.
        /// </summary>
        public Dictionary<string, string> localizedNames { get; set; }

        public bool visible { get; set; }
    }
}
