/*
 * Two equipment rate kinds, Hourly at 0 as the default and Fixed at 1.
 */
namespace NorbeMex.Enums
{
    public enum EquipmentRateType
    {
        Hourly = 0,
        Fixed = 1,
    }
}
