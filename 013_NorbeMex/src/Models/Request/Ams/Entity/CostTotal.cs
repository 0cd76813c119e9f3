/*
 * Same shape as CostHistory: an EntityType string plus an EntityUids list.
 */
using System.Collections.Generic;

namespace NorbeMex.Models.Request.Ams.Entity
{
    public class CostTotal
    {
        public string EntityType { get; set; }
        public List<string> EntityUids { get; set; }
    }
}
