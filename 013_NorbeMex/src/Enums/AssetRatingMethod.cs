/*
 * Three rating methods at 1 to 3, with Null as 0.
 */
namespace NorbeMex.Enums
{
    public enum AssetRatingMethod
    {
        Null = 0,
        CONDITIONRATING = 1,
        SIDEWALKRATING = 2,
        TREEDAMAGERATING = 3,
    }
}
