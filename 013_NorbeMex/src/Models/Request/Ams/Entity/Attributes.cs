/*
 * Carries one EntityType string with no logic; it stays null unless set.
 */
namespace NorbeMex.Models.Request.Ams.Entity
{
    public class Attributes
    {
        public string EntityType { get; set; }
    }
}
