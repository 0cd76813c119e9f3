/*
 * Enumeration whose only member has the explicit value 1.
 */
namespace CalraTo.Enums
{
    public enum AccountCustomFieldType
    {
        Orgnumber = 1,
    }
}
