/*
 * Two rate add methods: Percent is 0 and the default, and Fixed is 1.
 */
namespace NorbeMex.Enums
{
    public enum RateAddMethod
    {
        Percent,
        Fixed
    }
}
