/*
 * Mirrors AddAlias: EntityType and LayerName strings, both null until set.
 */
namespace NorbeMex.Models.Request.Ams.Entity
{
    public class RemoveAlias
    {
        public string EntityType { get; set; }
        public string LayerName { get; set; }
    }
}
