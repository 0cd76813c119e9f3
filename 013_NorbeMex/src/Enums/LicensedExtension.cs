/*
 * Licensed extensions numbered 0 to 3, with UnknownExtension at 0 as the default.
 */
namespace NorbeMex.Enums
{
    public enum LicensedExtension
    {
        UnknownExtension,
        CwAnalytics,
        WebHooks,
        PLLPublicApp
    }
}
