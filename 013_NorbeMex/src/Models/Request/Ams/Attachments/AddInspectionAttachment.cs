/*
 * Holds comments, a file name and an inspection id for adding an attachment.
 */
namespace NorbeMex.Models.Request.Ams.Attachments
{
    public class AddInspectionAttachment
    {
        public string Comments { get; set; }
        public string Filename { get; set; }
        public int InspectionId { get; set; }
    }
}
