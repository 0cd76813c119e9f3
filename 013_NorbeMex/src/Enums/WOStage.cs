/*
 * Two work order stages: PROPOSED is 0 and the default, and ACTUAL is 1.
 */
namespace NorbeMex.Enums
{
    public enum WOStage
    {
        PROPOSED,
        ACTUAL
    }
}
