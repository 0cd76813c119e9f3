/*
 * Holds a single settable EntityType string, null until assigned, and nothing else.
 */
namespace NorbeMex.Models.Request.Ams.Entity
{
    public class Aliases
    {
        public string EntityType { get; set; }
    }
}
