/*
 * Two internal resource codes, 207 for work order import and 212 for export.
 */
namespace NorbeMex
{
    enum ResourceType
    {
        WorkOrderImport = 207,
        WorkOrderExport = 212
    }
}
