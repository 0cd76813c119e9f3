/*
 * Holds one entity type string whose visible fields are wanted.
 */
namespace NorbeMex.Models.Request.Ams.Entity
{
    public class VisibleFields
    {
        public string EntityType { get; set; }
    }
}
