/*
 * Links an attachment id to an inspection id.
 */
namespace NorbeMex.Models
{
    public class InspAttachment
    {
        public int InspectionId { get; set; }

        public int Id { get; set; }
    }
}
