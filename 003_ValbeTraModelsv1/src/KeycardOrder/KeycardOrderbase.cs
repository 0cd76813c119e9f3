/*
 * Holds one keycard order as settable properties with no logic; the keycard, issuer, salesman and
 * workorder are referred to by int? numbers only.
 */
using System;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace ValbeTra.Models.v1.KeycardOrder
{
    public class KeycardOrderbase
    {
        public int Id { get; set; }
        public int? Keycard { get; set; }
        public int? ReturnedTo { get; set; }
        public int? Issuer { get; set; }
        public string Receiver { get; set; }
        public string ReceiverPhone { get; set; }
        /// <summary>
        /// Out is typed DateTime? while In is a string, so only Out is guaranteed to be a real date
        /// or null.
        /// </summary>
        public DateTime? Out { get; set; }
        public string In { get; set; }
        public DateTime? Created { get; set; }
        public DateTime? Modified { get; set; }
        public int? Salesman { get; set; }
        public int? Workorder { get; set; }
        public DateTime? Due { get; set; }
        public string Signature { get; set; }
        public string SignData { get; set; }
    }
}
