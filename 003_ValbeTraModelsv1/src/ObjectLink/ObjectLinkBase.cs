/*
 * Holds one link as string Left and Right values with no logic; Invert is int? and Quantity a
 * nullable decimal.
 */
using System.ComponentModel.DataAnnotations;

namespace ValbeTra.Models.v1.ObjectLink
{
    public class ObjectLinkBase
    {
        public int Id { get; set; }
        public string Left { get; set; }
        public string Right { get; set; }
        public int? Invert { get; set; }
        public string RightField { get; set; }
        public string LeftTable { get; set; }
        public decimal? Quantity { get; set; }
    }
}
