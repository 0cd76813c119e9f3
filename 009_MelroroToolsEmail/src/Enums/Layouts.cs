/*
 * Layout choices; Build uses the factory whose AppliesTo accepts one.
 */
namespace Melroro.Tools.Email.Enums
{
    public enum Layouts
    {
        DefaultLayout
    }
}
