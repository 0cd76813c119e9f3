/*
 * Material cost types numbered from 1 to 4, so the default value 0 names no member.
 */
namespace NorbeMex.Enums
{
    public enum MaterialCostType
    {
        AVERAGE=1,
        CURRENT,
        FIFO,
        LIFO
    }
}
