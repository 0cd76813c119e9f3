/*
 * Three tree node text types, C, CD and D, numbered 0 to 2.
 */
namespace NorbeMex.Enums
{
    public enum TreeNodeTextType
    {
        C,
        CD,
        D
    }
}
