/*
 * Levels Domain, Group and User at 1 to 3, with Null as 0.
 */
namespace NorbeMex.Enums
{
    public enum ApplyLevel
    {
        Null = 0,
        Domain = 1,
        Group = 2,
        User = 3,
    }
}
