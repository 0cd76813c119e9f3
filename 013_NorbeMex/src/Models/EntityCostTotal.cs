/*
 * Total cost and hours for one entity, identified by its type and uid, both as decimals.
 */
namespace NorbeMex.Models
{
    public class EntityCostTotal
    {
        public string EntityType { get; set; }

		public string EntityUid { get; set; }

        public decimal TotalCost { get; set; }

        public decimal TotalHours { get; set; }
    }
}
