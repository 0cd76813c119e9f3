/*
 * Reading action types where Null is 0 and the default, followed by Interval, Milestone and
 * Threshold.
 */
namespace NorbeMex.Enums
{
    public enum ReadingActionType
    {
        Null,
        Interval,
        Milestone,
        Threshold
    }
}
