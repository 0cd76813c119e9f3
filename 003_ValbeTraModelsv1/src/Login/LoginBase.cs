/*
 * Models one login record as settable properties with no logic or validation. The Login property
 * holds a DateTime?, while IP, UserAgent and VerifiedUser are free strings.
 */
using System;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace ValbeTra.Models.v1.Login
{
    public class LoginBase
    {
        public int Id { get; set; }
        public int? Salesman { get; set; }
        public string IP { get; set; }
        public DateTime? Login { get; set; }
        /// <summary>
        /// Status, Mobile and Security are int? values, so any integer or null is accepted.
        /// </summary>
        public int? Status { get; set; }
        public DateTime? LastActivity { get; set; }
        public int? SessionId { get; set; }
        public int? ActiveSeconds { get; set; }
        public string UserAgent { get; set; }
        public string Purpose { get; set; }
        public int? Mobile { get; set; }
        public int? SetupSalesman { get; set; }
        public int? Security { get; set; }
        public string VerifiedUser { get; set; }
    }
}
