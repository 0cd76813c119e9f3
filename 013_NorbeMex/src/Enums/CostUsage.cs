/*
 * Four cost usage kinds numbered 0 to 3, with Actual as the default.
 */
namespace NorbeMex.Enums
{
    public enum CostUsage
    {
        Actual = 0,
        Projected = 1,
        Template = 2,
        Reported = 3,
    }
}
