/*
 * Licensed features counting up by one from UnknownFeature at 0, which is also the default.
 */
namespace NorbeMex.Enums
{
    public enum LicensedFeature
    {
        UnknownFeature,
        ViewInspections,
        EditInspections,
        ViewServiceRequest,
        EditServiceRequest,
        ViewWorkOrder,
        EditWorkOrder,
        EquipmentCheckOut,
        OfficeField,
        Respond,
        Eurl,
        PaverInterface,
        Contracts,
        Storeroom,
        PLL,
        Cw4XL,
        TableEditor,
        CCTVInterface,
        MobileAndroid,
        MobileiOS,
        BudgetTool,
        /// <summary>
        /// BudgetTool falls at 20 but RespondCase is pinned at 22, so no member holds 21.
        /// RespondInspection through RespondWorkOrder then take 23 to 26.
        /// </summary>
        RespondCase = 22,
        RespondInspection,
        RespondServiceRequest,
        RespondTaskManager,
        RespondWorkOrder
    }
}
