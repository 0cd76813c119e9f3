// Stand-in for MightyLittleGeodesy's SWEREF99Position (the library is not served): a SWEREF 99
// grid position that converts to WGS84. The projection maths is handed on to ProjNET.
using ProjNet.CoordinateSystems;
using ProjNet.CoordinateSystems.Transformations;

namespace MightyLittleGeodesy.Positions
{
    public class SWEREF99Position
    {
        public enum SWEREFProjection
        {
            sweref_99_16_30
        }

        // SWEREF 99 is tied to ETRS89 on the GRS 1980 ellipsoid, which WGS84 matches at this precision.
        private const string Sweref99_16_30 =
            "PROJCS[\"SWEREF99 16 30\",GEOGCS[\"SWEREF99\",DATUM[\"SWEREF99\",SPHEROID[\"GRS 1980\",6378137,298.257222101],TOWGS84[0,0,0,0,0,0,0]]," +
            "PRIMEM[\"Greenwich\",0],UNIT[\"degree\",0.0174532925199433]],PROJECTION[\"Transverse_Mercator\"]," +
            "PARAMETER[\"latitude_of_origin\",0],PARAMETER[\"central_meridian\",16.5],PARAMETER[\"scale_factor\",1]," +
            "PARAMETER[\"false_easting\",150000],PARAMETER[\"false_northing\",0],UNIT[\"metre\",1]]";

        // Built once: the WKT and the projection never change between positions.
        private static readonly MathTransform ToWgs84Transform = new CoordinateTransformationFactory()
            .CreateFromCoordinateSystems((CoordinateSystem)new CoordinateSystemFactory().CreateFromWkt(Sweref99_16_30), GeographicCoordinateSystem.WGS84)
            .MathTransform;

        public double Latitude { get; }
        public double Longitude { get; }
        public SWEREFProjection Projection { get; }

        /// <summary>n is the northing and e the easting, in metres.</summary>
        public SWEREF99Position(double n, double e, SWEREFProjection projection)
        {
            Latitude = n;
            Longitude = e;
            Projection = projection;
        }

        public WGS84Position ToWGS84()
        {
            (double lon, double lat) = ToWgs84Transform.Transform(Longitude, Latitude);
            return new WGS84Position(lat, lon);
        }
    }
}
