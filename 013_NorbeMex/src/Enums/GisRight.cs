/*
 * Three GIS rights, View, Attribute and Geometry, numbered 0 to 2. View is the default.
 */
namespace NorbeMex.Enums
{
    public enum GISRight
    {
        View,
        Attribute,
        Geometry
    }
}
