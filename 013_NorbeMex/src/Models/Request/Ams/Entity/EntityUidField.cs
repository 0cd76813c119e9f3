/*
 * Holds one EntityType string property with a public getter and setter.
 */
namespace NorbeMex.Models.Request.Ams.Entity
{
    public class EntityUidField
    {
        public string EntityType { get; set; }
    }
}
