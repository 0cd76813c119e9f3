/*
 * Five labor rate types numbered 0 to 4, with Hourly as the default.
 */
namespace NorbeMex.Enums
{
    public enum LaborRateType
    {
        Hourly,
        Overtime,
        Emergency,
        Fixed,
        PerUnit
    }
}
