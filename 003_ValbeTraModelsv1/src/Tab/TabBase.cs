/*
 * Holds one tab definition: name, list name, sort order, read and write access strings,
 * parameters, a default flag, a badge URL, mobile and web flags, and timestamps.
 */
using System;
using ValbeTra.Models.Attributes;
namespace ValbeTra.Models.v1.Tab
{
    public class TabBase
    {
        public int Id { get; set; }
        public string Name { get; set; }
        public string ListName { get; set; }
        public int? Sort { get; set; }
        public string Access { get; set; }
        public string Parameters { get; set; }
        public int? Default { get; set; }
        public DateTime? Created { get; set; }
        public DateTime? Modified { get; set; }
        public string BadgeURL { get; set; }
        public int? Mobile { get; set; }
        public int? Web { get; set; }
        public string AccessWrite { get; set; }
    }
}
