/*
 * Container types Domain (0, the default) and User (1), laid out the same as
 * WidgetContainerTabType.
 */
namespace NorbeMex.Enums
{
    public enum WidgetContainerType
    {
        Domain,
        User
    }
}
