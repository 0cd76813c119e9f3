/*
 * Three contractor rate kinds numbered from 0, so Hourly is the default.
 */
namespace NorbeMex.Enums
{
    public enum ContractorRateType
    {
        Hourly = 0,
        Fixed = 1,
        PerUnit = 2,
    }
}
