/*
 * Holds one imported price row as settable properties with no logic; only Id is non-nullable, so a
 * new instance has Id 0 and everything else null.
 */
using System;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace ValbeTra.Models.v1.ImportedPrice
{
    public class ImportedPriceBase
    {
        public int Id { get; set; }
        public string Pricelist { get; set; }
        public string No { get; set; }
        public decimal? Price { get; set; }
        public int? Company { get; set; }
        public int? NoDelete { get; set; }
        public Guid? GuidId { get; set; }
    }
}
