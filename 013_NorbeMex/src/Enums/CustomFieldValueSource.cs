/*
 * Two value sources, DEFAULT at 0 and PARENTWO at 1.
 */
namespace NorbeMex.Enums
{
    public enum CustomFieldValueSource
    {
        DEFAULT = 0,
        PARENTWO = 1
    }
}
