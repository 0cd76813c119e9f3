/*
 * Four categories A, B, C and NA with values 1 to 4.
 */
namespace NorbeMex.Enums
{
    public enum AbcCatClass
    {
        A = 1,
        B,
        C,
        NA
    }
}
