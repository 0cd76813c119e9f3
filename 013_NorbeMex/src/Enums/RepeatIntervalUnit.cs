/*
 * Four single-letter repeat interval units numbered 0 to 3, in the order D, W, M, Y.
 */
namespace NorbeMex.Enums
{
    public enum RepeatIntervalUnit
    {
        D,
        W,
        M,
        Y
    }
}
