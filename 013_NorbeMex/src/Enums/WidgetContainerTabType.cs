/*
 * Tab types Domain, which is 0 and the default, and User, which is 1.
 */
namespace NorbeMex.Enums
{
    public enum WidgetContainerTabType
    {
        Domain,
        User
    }
}
