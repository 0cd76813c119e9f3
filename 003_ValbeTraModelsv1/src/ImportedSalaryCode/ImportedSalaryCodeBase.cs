/*
 * Holds one imported salary code as plain settable properties with no logic or validation.
 */
using System;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace ValbeTra.Models.v1.ImportedSalaryCode
{
    public class ImportedSalaryCodeBase
    {
        public int Id { get; set; }
        public string Code { get; set; }
        public string Description { get; set; }
        public int? NoDelete { get; set; }
        public int? RegularTime { get; set; }
        /// <summary>
        /// Spelled Guid_id here, while the other imported classes in this set use GuidId, so code
        /// matching members by name cannot treat them alike.
        /// </summary>
        public Guid? Guid_id { get; set; }
        public string Unit { get; set; }
    }
}
