/*
 * Search types numbered 0 to 19. Null is 0 and the default, while Unknown sits at 18, ahead of
 * Employee at 19, not at either end.
 */
namespace NorbeMex.Enums
{
    public enum SearchType
    {
        Null,
        Request,
        WorkOrder,
        Inspection,
        Contract,
        Permit,
        GIS,
        PermitTask,
        PermitAddress,
        InspCommon,
        Case,
        WorkOrderEntity,
        StoreTransaction,
        Requisition,
        Material,
        WorkActivity,
        MaterialLeaf,
        WoTemplate,
        Unknown,
        Employee
    }
}
