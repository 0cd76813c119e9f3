/*
 * Holds the id of an existing scale, its new value and an optional SharedWithin setting.
 */
namespace NorbeMex.Models.Request.Ams.Bookmark
{
    public class UpdateScale
    {
        public int ScaleId { get; set; }
        public double Scale { get; set; }
        public int? SharedWithin { get; set; }
    }
}
