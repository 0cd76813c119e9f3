using System;
using NorbeMex.Enums;

namespace NorbeMex.Models
{
    /// <summary>
    /// A history item recorded against an entity, keyed by EntityType and EntityUid.
    /// </summary>
    public class EntityHistory
    {
        public string Id { get; set; }

        public string Kind { get; set; }

        public string Description { get; set; }

        public string Status { get; set; }

        public DateTime Created { get; set; }

        public DateTime Closed { get; set; }

        public string EntityUid { get; set; }

        public string EntityType { get; set; }


        /// <summary>
        /// The date this item has been started for field work. 
        /// </summary>
        public DateTime ActualStart { get; set; }

        /// <summary>
        /// The date this item has been closed.  
        /// </summary>
        public DateTime ActualFinish { get; set; }

        /// <summary>
        /// The date this item has been inspected(inspection).
        /// </summary>
        public DateTime Inspected { get; set; }

        /// <summary>
        /// The type of work order generate: WorkOrder,Inspection
        /// </summary>
        public WOExpenseType ExpenseType { get; set; }
    }
}
