/*
 * Holds a nullable integer DomainId, so leaving it unset differs from zero.
 */
namespace NorbeMex.Models.Request.Ams.Entity
{
    public class Groups
    {
        public int? DomainId { get; set; }
    }
}
