/*
 * Duration units where Null is 0 and the default, followed by H and D.
 */
namespace NorbeMex.Enums
{
    public enum WorkDurationUnit
    {
        Null,
        H,
        D
    }
}
