/*
 * Relative date units run from Null at 0, the default, up to Years at 6.
 */
namespace NorbeMex.Enums
{
    public enum RelativeDateUnit
    {
        Null,
        Minutes,
        Hours,
        Days,
        Weeks,
        Months,
        Years
    }
}
