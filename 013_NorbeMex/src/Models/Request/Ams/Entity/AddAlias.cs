/*
 * Holds two settable strings, EntityType and LayerName, both null until assigned.
 */
namespace NorbeMex.Models.Request.Ams.Entity
{
    public class AddAlias
    {
        public string EntityType { get; set; }
        public string LayerName { get; set; }
    }
}
