/*
 * Rectangle given by its minimum and maximum X and Y.
 */
namespace NorbeMex.Models
{
    public class GISExtent
    {
        public double XMin { get; set; }

        public double XMax { get; set; }

        public double YMin { get; set; }

        public double YMax { get; set; }
    }
}
