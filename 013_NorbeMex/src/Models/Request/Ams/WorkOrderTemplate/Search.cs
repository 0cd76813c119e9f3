/*
 * Gathers optional criteria as lists of allowed values, nullable flags and paired Minimum and
 * Maximum bounds, with no logic of its own. List members default to null and value members are all
 * nullable, so only the criteria a caller assigns carry a value.
 */
using System;
using System.Collections.Generic;

namespace NorbeMex.Models.Request.Ams.WorkOrderTemplate
{
    public class Search
    {
        public List<string> AcctNum { get; set; }
        public List<string> ApplyToEntity { get; set; }
        public bool? AutoCreateTask { get; set; }
        public bool? Cancel { get; set; }
        public List<int> CopyCustomFieldVal { get; set; }
        /// <summary>
        /// CycleFrom, CycleIntervalUnit, CycleType, ExpenseType and Stage are integer lists here,
        /// whereas the same names are strings in the Update class, so values cannot be copied
        /// across without conversion.
        /// </summary>
        public List<int> CycleFrom { get; set; }
        public bool? CycleIncludeWeekends { get; set; }
        public List<int> CycleIntervalNum { get; set; }
        public List<int> CycleIntervalUnit { get; set; }
        public List<int> CycleType { get; set; }
        public List<int> DaysToComplete { get; set; }
        public List<string> DefaultProject { get; set; }
        public List<int> DefaultProjectSid { get; set; }
        public List<string> Description { get; set; }
        public List<int> DomainId { get; set; }
        public List<int> ExpenseType { get; set; }
        public bool? IncludeComments { get; set; }
        public bool? IncludeInstructions { get; set; }
        public bool? IsReactive { get; set; }
        /// <summary>
        /// Several criteria appear both as an exact-value list and as bounds, such as MaintScore,
        /// CycleIntervalNum, DefaultProjectSid, WarrantyDuration and WOMapScale; the class does not
        /// say how the two combine.
        /// </summary>
        public List<int> MaintScore { get; set; }
        public List<string> MapTemplateName { get; set; }
        /// <summary>
        /// Bounds come in pairs for CreateDate, CycleIntervalNum, DefaultProjectSid, Effort,
        /// MaintScore, WarrantyDuration, WOMapScale and WoTemplateId; nothing checks that the lower
        /// bound is below the upper one.
        /// </summary>
        public DateTime? MaximumCreateDate { get; set; }
        public int? MaximumCycleIntervalNum { get; set; }
        public int? MaximumDefaultProjectSid { get; set; }
        public decimal? MaximumEffort { get; set; }
        public int? MaximumMaintScore { get; set; }
        public int? MaximumNumDaysBefore { get; set; }
        public int? MaximumWarrantyDuration { get; set; }
        public int? MaximumWOMapScale { get; set; }
        /// <summary>
        /// The template id bounds are strings, unlike the numeric bounds around them.
        /// </summary>
        public string MaximumWoTemplateId { get; set; }
        public int? MiminumNumDaysBefore { get; set; }
        public DateTime? MinimumCreateDate { get; set; }
        public int? MinimumCycleIntervalNum { get; set; }
        public int? MinimumDefaultProjectSid { get; set; }
        public decimal? MinimumEffort { get; set; }
        public int? MinimumMaintScore { get; set; }
        public int? MinimumWarrantyDuration { get; set; }
        public int? MinimumWOMapScale { get; set; }
        public string MinimumWoTemplateId { get; set; }
        public List<int> NumDaysBefore { get; set; }
        public List<string> Printer { get; set; }
        public List<string> Priority { get; set; }
        public bool? RequireAssetOnClose { get; set; }
        public List<string> Shop { get; set; }
        public List<int> Stage { get; set; }
        public List<int> SubmitToEmployeeSid { get; set; }
        public List<int> SupervisorEmployeeSid { get; set; }
        public List<string> UnitsAccompDesc { get; set; }
        public bool? UnitsAccompDescLock { get; set; }
        public List<int> WarrantyDuration { get; set; }
        public List<int> WarrantyDurationUnit { get; set; }
        public List<string> WOCategory { get; set; }
        public List<int> WOCustFieldCatId { get; set; }
        public List<int> WOMapScale { get; set; }
        public List<int> WOOutput { get; set; }
        public List<string> WOPrintTmpt { get; set; }
        public List<string> WorkMonth { get; set; }
        public List<string> WoTemplateIds { get; set; }
    }
}
