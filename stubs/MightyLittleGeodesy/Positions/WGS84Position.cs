// Stand-in for MightyLittleGeodesy's WGS84Position (the library is not served): a WGS84 position in degrees.
namespace MightyLittleGeodesy.Positions
{
    public class WGS84Position
    {
        public double Latitude { get; }
        public double Longitude { get; }

        public WGS84Position(double latitude, double longitude)
        {
            Latitude = latitude;
            Longitude = longitude;
        }
    }
}
