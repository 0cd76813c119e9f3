/*
 * Settable record holding a search definition's ids, name, SearchType, owner, ApplyLevel sharing,
 * inbox and event layer flags, and two URL strings.
 */
using NorbeMex.Enums;
using System;

namespace NorbeMex.Models
{
    public class SearchDefinitionName
    {
        public int SearchId { get; set; }
        public int DomainId { get; set; }
        public string SearchName { get; set; }
        public SearchType SearchFor { get; set; }
        public string Description { get; set; }
        public DateTime DateTimeModified { get; set; }
        public int EmployeeSid { get; set; }
        public string EmployeeName { get; set; }
        public ApplyLevel SharedWithin { get; set; }
        public bool ApplyToInbox { get; set; }
        public bool ApplyToEventLayer { get; set; }
        /// <summary>
        /// Fully qualified because using System also brings System.DayOfWeek into scope, which
        /// would make a bare DayOfWeek ambiguous.
        /// </summary>
        public NorbeMex.Enums.DayOfWeek StartDayOfWeek { get; set; }
        public string MapUrl { get; set; }
        public string ServiceUrl { get; set; }
    }
}
