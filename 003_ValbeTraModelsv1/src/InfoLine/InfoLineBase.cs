/*
 * Holds one info line as plain settable properties with no logic or validation.
 */
using ValbeTra.Models.v1.Info;
using ValbeTra.Models.v1.Login;
using System;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace ValbeTra.Models.v1.InfoLine
{
    public class InfoLineBase
    {
        public int Id { get; set; }
        /// <summary>
        /// Info and SessionId are plain int? values rather than object references, so nothing in
        /// this class ties them to a loaded record.
        /// </summary>
        public int? Info { get; set; }
        public int? SessionId { get; set; }
        public int? Type { get; set; }
        public int? Sort { get; set; }
        public string Content { get; set; }
        public DateTime? Created { get; set; }
        public DateTime? Modified { get; set; }
    }
}
