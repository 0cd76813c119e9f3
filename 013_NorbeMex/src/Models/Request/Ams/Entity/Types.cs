/*
 * Holds both a single EntityGroup string and a list of EntityGroups strings.
 */
using System.Collections.Generic;

namespace NorbeMex.Models.Request.Ams.Entity
{
    public class Types
    {
        public string EntityGroup { get; set; }
        public List<string> EntityGroups { get; set; }
    }
}
