/*
 * Holds an entity type and uid plus a non-nullable OnlyOpenWAs flag that defaults to false.
 */
namespace NorbeMex.Models.Request.Ams.Entity
{
    public class WorkActivityHistory
    {
        public string EntityType { get; set; }
        public string EntityUid { get; set; }
        public bool OnlyOpenWAs { get; set; }
    }
}
