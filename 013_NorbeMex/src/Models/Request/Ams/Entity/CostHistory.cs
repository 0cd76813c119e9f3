/*
 * Pairs an EntityType string with an EntityUids string list, both initially null.
 */
using System.Collections.Generic;

namespace NorbeMex.Models.Request.Ams.Entity
{
    public class CostHistory
    {
        public string EntityType { get; set; }
        public List<string> EntityUids { get; set; }
    }
}
