/*
 * Eight version identifiers with consecutive values 0 through 7.
 */
namespace NorbeMex.Enums
{
    public enum ApiVersionEnum
    {
        V20121 = 0,
        V2013 = 1,
        V2014 = 2,
        V2015 = 3,
        V15_1 = 4,
        V15_1_1 = 5,
        V15_1_2 = 6,
        V15_2 = 7,
    }
}
