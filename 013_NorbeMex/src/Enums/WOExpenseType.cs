/*
 * Two expense types: MAINT is 0 and the default, and CIP is 1.
 */
namespace NorbeMex.Enums
{
    public enum WOExpenseType
    {
        MAINT,
        CIP
    }
}
