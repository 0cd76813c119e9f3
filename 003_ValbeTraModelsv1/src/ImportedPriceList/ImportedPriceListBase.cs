/*
 * Models one imported price list entry as plain settable properties with no logic; all members
 * except the int Id accept null.
 */
using System;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace ValbeTra.Models.v1.ImportedPriceList
{
    public class ImportedPriceListBase
    {
        public int Id { get; set; }
        public string No { get; set; }
        public string Name { get; set; }
        public int? Company { get; set; }
        public int? NoDelete { get; set; }
        public Guid? GuidId { get; set; }
        public string Note { get; set; }
    }
}
