/*
 * Three output choices numbered 0 to 2. WorkOrderAndMap is its own value 2, not a bitwise mix of
 * WorkOrder and Map.
 */
namespace NorbeMex.Enums
{
    public enum WOOutputType
    {
        WorkOrder,
        Map,
        WorkOrderAndMap
    }
}
