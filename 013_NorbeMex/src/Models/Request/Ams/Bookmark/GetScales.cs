/*
 * Holds scale filters EmployeeSid, GroupId and DomainId, each of which may be null.
 */
namespace NorbeMex.Models.Request.Ams.Bookmark
{
    public class GetScales
    {
        public int? EmployeeSid { get; set; }
        public int? GroupId { get; set; }
        public int? DomainId { get; set; }
    }
}
