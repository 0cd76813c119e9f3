/*
 * Sunday through Saturday at 0 to 6, the same values System.DayOfWeek uses.
 */
namespace NorbeMex.Enums
{
    public enum DayOfWeek
    {
        Sunday = 0,
        Monday = 1,
        Tuesday = 2,
        Wednesday = 3,
        Thursday = 4,
        Friday = 5,
        Saturday = 6,
    }
}
