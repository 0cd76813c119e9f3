/*
 * Seven numeric value modes numbered 0 to 6, with Nulls as the default.
 */
namespace NorbeMex.Enums
{
    public enum NumericValueMode
    {
        Nulls,
        MinMax,
        ListOfValues,
        NotListOfValues,
        Disjoint,
        Invalid,
        NotNull
    }
}
