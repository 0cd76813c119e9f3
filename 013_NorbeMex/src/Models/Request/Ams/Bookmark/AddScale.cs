/*
 * Holds a scale value as a double and an optional SharedWithin setting.
 */
namespace NorbeMex.Models.Request.Ams.Bookmark
{
    public class AddScale
    {
        public double Scale { get; set; }
        public int? SharedWithin { get; set; }
    }
}
