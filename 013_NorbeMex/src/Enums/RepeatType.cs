/*
 * Three repeat types. NEVER is 0, so it is the default value.
 */
namespace NorbeMex.Enums
{
    public enum RepeatType
    {
        NEVER,
        ONCE,
        EVERY
    }
}
