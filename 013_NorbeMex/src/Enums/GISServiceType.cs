/*
 * Seventeen GIS service kinds numbered 0 to 16. UNKNOWN sits at 12 rather than at either end, so
 * the default value is DYNAMICMAP.
 */
namespace NorbeMex.Enums
{
    public enum GISServiceType
    {
        DYNAMICMAP,
        TILEDMAP,
        IMAGEMAP,
        GEOCODE,
        GEOMETRY,
        FEATURELAYER,
        WEBMAP,
        HEATMAP,
        KMLLAYER,
        WMSLAYER,
        GEODATA,
        SOE,
        UNKNOWN,
        RESOURCEPROXY,
        TILEPACKAGE,
        PRINTING,
        ROUTING
    }
}
