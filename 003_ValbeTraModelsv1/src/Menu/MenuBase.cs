/*
 * Holds one menu entry as settable properties with no logic or validation.
 */
using System;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace ValbeTra.Models.v1.Menu
{
    public class MenuBase
    {
        public int Id { get; set; }
        public int? Type { get; set; }
        /// <summary>
        /// Parent is an int?, so an entry can hold null here, and nothing in this class links it to
        /// another entry.
        /// </summary>
        public int? Parent { get; set; }
        public int? Sort { get; set; }
        public string Name { get; set; }
        public string Icon { get; set; }
        public string Access { get; set; }
        public string Target { get; set; }
        public string MenuBadge { get; set; }
        public DateTime? Created { get; set; }
        public DateTime? Modified { get; set; }
    }
}
