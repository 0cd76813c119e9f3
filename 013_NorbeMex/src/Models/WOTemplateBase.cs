/*
 * Settable record of template settings, many named and typed like the matching WorkOrderBase
 * properties, such as Priority, Stage, ExpenseType, Effort and the Cycle fields. It is not a base
 * class of WorkOrderBase, so WorkOrderBase.As<T> cannot fill it, and nothing here copies values
 * between the two.
 */
using NorbeMex.Enums;
using System;

namespace NorbeMex.Models
{
    public class WOTemplateBase
    {
        public string WOTemplateId { get; set; }
        public string Description { get; set; }
        public string ApplyToEntity { get; set; }
        public string Priority { get; set; }
        public string Status { get; set; }
        public string WOCategory { get; set; }
        public string AcctNum { get; set; }
        public bool Cancel { get; set; }
        public WOStage Stage { get; set; }
        public WOExpenseType ExpenseType { get; set; }
        public bool IsReactive { get; set; }
        /// <summary>
        /// DaysToComplete and MaintScore are ints, while Effort is a decimal, matching the type of
        /// WorkOrderBase.Effort.
        /// </summary>
        public int DaysToComplete { get; set; }
        public int MaintScore { get; set; }
        public decimal Effort { get; set; }
        public bool AutoCreateTask { get; set; }
        public int DefaultProjectSid { get; set; }
        public string DefaultProject { get; set; }
        public int DomainId { get; set; }
        public string UnitsAccompDesc { get; set; }
        public bool UnitsAccompDescLock { get; set; }
        public string Shop { get; set; }
        /// <summary>
        /// The Cycle fields share their types with WorkOrderBase's cycle properties;
        /// CycleIncludeWeekends has no counterpart there.
        /// </summary>
        public int CycleIntervalNum { get; set; }
        public RepeatType CycleType { get; set; }
        public RepeatFromDate CycleFrom { get; set; }
        public RepeatIntervalUnit CycleIntervalUnit { get; set; }
        public bool CycleIncludeWeekends { get; set; }
        /// <summary>
        /// WarrantyDurationUnit reuses the RepeatIntervalUnit enum that CycleIntervalUnit uses.
        /// </summary>
        public int WarrantyDuration { get; set; }
        public RepeatIntervalUnit WarrantyDurationUnit { get; set; }
        public int SubmitToEmployeeSid { get; set; }
        public int SupervisorEmployeeSid { get; set; }
        public CustomFieldValueSource CopyCustomFieldVal { get; set; }
        /// <summary>
        /// CreateDate is a non-nullable DateTime, so an unset value reads as DateTime.MinValue.
        /// </summary>
        public DateTime CreateDate { get; set; }
        public string Comments { get; set; }
        public string Instructions { get; set; }
        public string WorkMonth { get; set; }
        public int NumDaysBefore { get; set; }
        public int WOCustFieldCatId { get; set; }
        public int WOMapScale { get; set; }
        public string Printer { get; set; }
        public string MapTemplateName { get; set; }
        public string WOMapExtent { get; set; }
        public string WOPrintTmpt { get; set; }
        public WOOutputType WOOutput { get; set; }
        public bool RequireAssetOnClose { get; set; }
    }
}
