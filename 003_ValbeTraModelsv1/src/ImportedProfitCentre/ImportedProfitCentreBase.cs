/*
 * Holds one imported profit centre as plain settable properties with no behaviour; Created and
 * Modified are typed as DateTime?, so they hold real dates or null.
 */
using System;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace ValbeTra.Models.v1.ImportedProfitCentre
{
    public class ImportedProfitCentreBase
    {
        public int Id { get; set; }
        public int? Company { get; set; }
        public string Code { get; set; }
        public string Name { get; set; }
        public DateTime? Created { get; set; }
        public DateTime? Modified { get; set; }
        public int? NoDelete { get; set; }
        public Guid? GuidId { get; set; }
    }
}
