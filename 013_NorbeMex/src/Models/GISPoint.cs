/*
 * Point with X and Y coordinates and an untyped Tag.
 */
namespace NorbeMex.Models
{
    public class GISPoint
    {
        public double X { get; set; }

        public double Y { get; set; }


        public object Tag { get; set; }
    }
}
