/*
 * Settable cost summary row for one work order and asset, with start and close dates and decimal
 * hours and cost totals.
 */
using System;

namespace NorbeMex.Models
{
    public class WorkOrderCostSummary
    {
        public string WorkOrderId { get; set; }
        public string AssetId { get; set; }
        public string AssetType { get; set; }
        public string AssetGroup { get; set; }
        public string WOCategory { get; set; }
        public string ActivityType { get; set; }
        public DateTime StartDate { get; set; }
        public DateTime CloseDate { get; set; }
        public decimal TotalHours { get; set; }
        /// <summary>
        /// Costs here are decimals, while WorkOrderBase keeps labor, material and equipment costs
        /// as doubles.
        /// </summary>
        public decimal LaborCost { get; set; }
        public decimal MaterialCost { get; set; }
        public decimal EquipmentCost { get; set; }
        public decimal LineItemCost { get; set; }
    }
}
