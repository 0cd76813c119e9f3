/*
 * R, N and L take 0 to 2 and Null comes last at 3, so the default is R, not Null.
 */
namespace NorbeMex.Enums
{
    public enum TreeNodeType
    {
        R,
        N,
        L,
        Null
    }
}
