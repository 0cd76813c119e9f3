/*
 * Holds bookmark filters EmployeeSid, WKID, WKT, GroupId and DomainId, where every integer filter
 * may be null.
 */
namespace NorbeMex.Models.Request.Ams.Bookmark
{
    public class GetBookmarks
    {
        public int? EmployeeSid { get; set; }
        public int? WKID { get; set; }
        public string WKT { get; set; }
        public int? GroupId { get; set; }
        public int? DomainId { get; set; }
    }
}
