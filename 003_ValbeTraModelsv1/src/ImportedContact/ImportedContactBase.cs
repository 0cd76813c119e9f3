/*
 * Holds an imported contact for a company: customer number, name, phone numbers, email and notes,
 * with ContactId, timestamps, NoDelete and GuidId.
 */
using System;
using ValbeTra.Models.Attributes;

namespace ValbeTra.Models.v1.ImportedContact
{
    public class ImportedContactBase
    {
        public int Id { get; set; }
        public int? Company { get; set; }
        /// <summary>
        /// ContactId is a nullable int separate from Id; nothing here links the two.
        /// </summary>
        public int? ContactId { get; set; }
        public string CustomerNumber { get; set; }
        public string Name { get; set; }
        public string Telephone { get; set; }
        public string Telephone2 { get; set; }
        public string Mobilephone { get; set; }
        public string Email { get; set; }
        public string Notes { get; set; }
        public DateTime? Created { get; set; }
        public DateTime? Modified { get; set; }
        public int? NoDelete { get; set; }
        public Guid? GuidId { get; set; }
    }
}
