/*
 * Models one keycard as a flat set of settable properties with no behaviour or validation. Only Id
 * is non-nullable. Related records such as office, vehicle, category and cabinet are held as int?
 * numbers, not object references.
 */
using System;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace ValbeTra.Models.v1.Keycard
{
    public class KeycardBase
    {
        public int Id { get; set; }
        public string No { get; set; }
        public string TagNo { get; set; }
        public int? KeyType { get; set; }
        public string Name { get; set; }
        public int? Creator { get; set; }
        public string Description { get; set; }
        public int? Office { get; set; }
        public DateTime? Created { get; set; }
        public DateTime? Modified { get; set; }
        /// <summary>
        /// Deleted and Discontinued are int? rather than bool, so any integer or null is accepted.
        /// </summary>
        public int? Deleted { get; set; }
        public string Location { get; set; }
        public int? Project0 { get; set; }
        public int? Project1 { get; set; }
        public int? Project2 { get; set; }
        public int? Discontinued { get; set; }
        public int? Company { get; set; }
        public int? Vehicle { get; set; }
        public int? OrderDue { get; set; }
        public int? Category { get; set; }
        public int? Cabinet { get; set; }
        public int? Position { get; set; }
        /// <summary>
        /// OutMessage and InMessage are independent strings, and nothing here fills or checks them.
        /// </summary>
        public string OutMessage { get; set; }
        public string InMessage { get; set; }
    }
}
