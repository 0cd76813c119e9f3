/*
 * Wide settable property bag with no behavior of its own, with a WorkOrderId string among its
 * members. Almost every member is nullable or a reference type, so an unset member stays null and
 * can be told apart from false, zero or an empty string; SuppressCycle is the only non-nullable
 * value and reads false unless set. Properties are listed alphabetically, ignoring case.
 */
using System;
using System.Collections.Generic;

namespace NorbeMex.Models.Request.Ams.WorkOrder
{
    public class Update
    {
        public string Account { get; set; }
        public DateTime? ActualFinishDate { get; set; }
        public DateTime? ActualStartDate { get; set; }
        public string Address { get; set; }
        public string ApplyToEntity { get; set; }
        public string AssetGroup { get; set; }
        /// <summary>
        /// CompletedBy and CompletedBySid are both nullable ints set independently; nothing here
        /// keeps the pair consistent.
        /// </summary>
        public int? CompletedBy { get; set; }
        public int? CompletedBySid { get; set; }
        public int? ContractorSid { get; set; }
        public string ContractWOId { get; set; }
        public bool? ContrBillable { get; set; }
        /// <summary>
        /// Integer keys must be unique; Dictionary.Add throws on a duplicate while the indexer
        /// replaces the earlier value.
        /// </summary>
        public Dictionary<int, string> CustomFieldValues { get; set; }
        /// <summary>
        /// Cycle settings are split over four members: CycleFrom, CycleIntervalUnit and CycleType
        /// as strings and CycleIntervalNum as a nullable int.
        /// </summary>
        public string CycleFrom { get; set; }
        public int? CycleIntervalNum { get; set; }
        public string CycleIntervalUnit { get; set; }
        public string CycleType { get; set; }
        /// <summary>
        /// Date1 to Date5, Num1 to Num5 and Text1 to Text20 are numbered slots whose meaning is not
        /// fixed in this class.
        /// </summary>
        public DateTime? Date1 { get; set; }
        public DateTime? Date2 { get; set; }
        public DateTime? Date3 { get; set; }
        public DateTime? Date4 { get; set; }
        public DateTime? Date5 { get; set; }
        public DateTime? DatePrinted { get; set; }
        public DateTime? DateSubmitTo { get; set; }
        public DateTime? DateSubmitToOpen { get; set; }
        public DateTime? DateToBePrinted { get; set; }
        public string Description { get; set; }
        public string District { get; set; }
        /// <summary>
        /// Effort is decimal while UnitsAccomplished and the Num slots are double, so converting
        /// between them needs an explicit cast.
        /// </summary>
        public decimal? Effort { get; set; }
        public string ExpenseType { get; set; }
        public DateTime? FromDate { get; set; }
        public DateTime? InitiateDate { get; set; }
        public string InitiatedByApp { get; set; }
        public int? InitiatedBySid { get; set; }
        public string Instructions { get; set; }
        public bool? LegalBillable { get; set; }
        public string Location { get; set; }
        public string MapPage { get; set; }
        public double? Num1 { get; set; }
        public double? Num2 { get; set; }
        public double? Num3 { get; set; }
        public double? Num4 { get; set; }
        public double? Num5 { get; set; }
        public int? PrimaryContractId { get; set; }
        public string Priority { get; set; }
        public int? Project { get; set; }
        public DateTime? ProjectedFinishDate { get; set; }
        public DateTime? ProjectedStartDate { get; set; }
        public bool? Reactive { get; set; }
        public int? RequestedBySid { get; set; }
        public string Resolution { get; set; }
        public DateTime? ScheduleDate { get; set; }
        public string Shop { get; set; }
        public string SourceWOId { get; set; }
        public string Stage { get; set; }
        public string Status { get; set; }
        public string StreetName { get; set; }
        /// <summary>
        /// SubmitTo, SubmitToOpenBy and Supervisor each pair with a Sid variant; all are nullable
        /// ints.
        /// </summary>
        public int? SubmitTo { get; set; }
        public int? SubmitToOpenBy { get; set; }
        public int? SubmitToOpenBySid { get; set; }
        public int? SubmitToSid { get; set; }
        public int? Supervisor { get; set; }
        public int? SupervisorSid { get; set; }
        /// <summary>
        /// Plain bool, so an object built without setting it carries false rather than staying
        /// unset.
        /// </summary>
        public bool SuppressCycle { get; set; }
        /// <summary>
        /// Alphabetical ordering puts Text10 through Text19 between Text1 and Text2.
        /// </summary>
        public string Text1 { get; set; }
        public string Text10 { get; set; }
        public string Text11 { get; set; }
        public string Text12 { get; set; }
        public string Text13 { get; set; }
        public string Text14 { get; set; }
        public string Text15 { get; set; }
        public string Text16 { get; set; }
        public string Text17 { get; set; }
        public string Text18 { get; set; }
        public string Text19 { get; set; }
        public string Text2 { get; set; }
        public string Text20 { get; set; }
        public string Text3 { get; set; }
        public string Text4 { get; set; }
        public string Text5 { get; set; }
        public string Text6 { get; set; }
        public string Text7 { get; set; }
        public string Text8 { get; set; }
        public string Text9 { get; set; }
        public string TileNo { get; set; }
        public bool? UnitsAccompDescLock { get; set; }
        public double? UnitsAccomplished { get; set; }
        public string UnitsAccomplishedDescription { get; set; }
        public bool? UpdateMap { get; set; }
        public string WOCategory { get; set; }
        /// <summary>
        /// WorkOrderId is an ordinary settable string; the class does not require it to be set.
        /// </summary>
        public string WorkOrderId { get; set; }
        public string WOTemplateId { get; set; }
    }
}
