/*
 * Describes one info entry as settable properties with no logic; only Id is non-nullable.
 */
using ValbeTra.Models.v1.Salesman;
using System;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace ValbeTra.Models.v1.Info
{
    public class InfoBase
    {
        public int Id { get; set; }
        public int? Sort { get; set; }
        public string Name { get; set; }
        public string Access { get; set; }
        public string Icon { get; set; }
        /// <summary>
        /// Hidden is an int?, not a bool, so any integer or null can be stored.
        /// </summary>
        public int? Hidden { get; set; }
        public DateTime? Created { get; set; }
        public DateTime? Modified { get; set; }
    }
}
