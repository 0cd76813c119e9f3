/*
 * Three RepeatFromDate values numbered 0 to 2, with ADATE as the default.
 */
namespace NorbeMex.Enums
{
    public enum RepeatFromDate
    {
        ADATE,
        PROJSTARTDATE,
        ACTUALFINISHDATE
    }
}
