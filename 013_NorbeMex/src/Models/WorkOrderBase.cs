/*
 * Settable record of one work order: ids, people, dates, costs, cycle settings and numbered
 * generic slots. As<T> builds a new T and fills it from this object by reflection, which lets a
 * plain WorkOrderBase be turned into a derived type such as WorkOrderImport while keeping every
 * base value. Apart from WorkOrderId, no property carries a mapping attribute.
 */
using NorbeMex.Enums;
using JalraTor.EntityFramework.Mapping;
using System;
using System.Reflection;

namespace NorbeMex.Models
{
    public class WorkOrderBase
    {
        #region public properties
        /// <summary>
        /// MapTo ties the work order id to the str_external_reference column, so renaming the
        /// property does not change the stored column. It is the identity the import compares
        /// local and remote work orders by.
        /// </summary>
        [MapTo("str_external_reference", true)]
        public string WorkOrderId { get; set; }
        public int DomainId { get; set; }
        public int ProjectSid { get; set; }
        public string WOTemplateId { get; set; }
        public int WOCustFieldCatId { get; set; }
        public bool Unattached { get; set; }
        public string AssetGroup { get; set; }
        public string ApplyToEntity { get; set; }
        /// <summary>
        /// People appear twice: as a string here (Supervisor, RequestedBy, SubmitTo and others) and
        /// as an int Sid further down; nothing in this class keeps a pair in step.
        /// </summary>
        public string Supervisor { get; set; }
        public string RequestedBy { get; set; }
        public string Location { get; set; }
        public string AcctNum { get; set; }
        public int ContractorSid { get; set; }
        public bool UpdateMap { get; set; }
        public bool LegalBillable { get; set; }
        public bool ContrBillable { get; set; }
        public RepeatFromDate CycleFrom { get; set; }
        public bool CreatedByCycle { get; set; }
        public string SourceWOId { get; set; }
        public string TransToWOId { get; set; }
        public string Description { get; set; }
        public string Priority { get; set; }
        public double WOXCoordinate { get; set; }
        public double WOYCoordinate { get; set; }
        public int NumDaysBefore { get; set; }
        public string WOAddress { get; set; }
        public string MapTemplateName { get; set; }
        public int WOMapScale { get; set; }
        public string InitiatedBy { get; set; }
        /// <summary>
        /// Every DateTime here is non-nullable, so a date that was never set reads as
        /// DateTime.MinValue rather than null.
        /// </summary>
        public DateTime InitiateDate { get; set; }
        public RepeatType CycleType { get; set; }
        public int CycleIntervalNum { get; set; }
        public string SubmitTo { get; set; }
        public RepeatIntervalUnit CycleIntervalUnit { get; set; }
        public string WOClosedBy { get; set; }
        public DateTime DateWOClosed { get; set; }
        public string ProjectName { get; set; }
        public DateTime DateSubmitTo { get; set; }
        public string SubmitToOpenBy { get; set; }
        public DateTime DateSubmitToOpen { get; set; }
        public DateTime FromDate { get; set; }
        public DateTime ProjStartDate { get; set; }
        public string WorkCompletedBy { get; set; }
        public DateTime ProjFinishDate { get; set; }
        public DateTime DateToBePrinted { get; set; }
        public WOOutputType WOOutput { get; set; }
        public DateTime ActualStartDate { get; set; }
        public DateTime ActualFinishDate { get; set; }
        public string MapPage { get; set; }
        public string Shop { get; set; }
        public string Status { get; set; }
        public bool Cancel { get; set; }
        public string CancelledBy { get; set; }
        public DateTime DateCancelled { get; set; }
        public DateTime ScheduleDate { get; set; }
        public string WOCategory { get; set; }
        public string TileNo { get; set; }
        public DateTime DatePrinted { get; set; }
        public WOStage Stage { get; set; }
        public WOExpenseType ExpenseType { get; set; }
        /// <summary>
        /// WOCost and the labor, material and equipment costs are doubles, but WOPermitCost is a
        /// decimal; arithmetic mixing them needs an explicit conversion.
        /// </summary>
        public double WOCost { get; set; }
        public double WOLaborCost { get; set; }
        public double WOMatCost { get; set; }
        public double WOEquipCost { get; set; }
        public decimal WOPermitCost { get; set; }
        public string CancelReason { get; set; }
        /// <summary>
        /// Text1 to Text10, Num1 to Num5 and Date1 to Date5 are generic slots; a second run, Text11
        /// to Text20, follows ActivityZone.
        /// </summary>
        public string Text1 { get; set; }
        public string Text2 { get; set; }
        public string Text3 { get; set; }
        public string Text4 { get; set; }
        public string Text5 { get; set; }
        public string Text6 { get; set; }
        public string Text7 { get; set; }
        public string Text8 { get; set; }
        public string Text9 { get; set; }
        public string Text10 { get; set; }
        public double Num1 { get; set; }
        public double Num2 { get; set; }
        public double Num3 { get; set; }
        public double Num4 { get; set; }
        public double Num5 { get; set; }
        public DateTime Date1 { get; set; }
        public DateTime Date2 { get; set; }
        public DateTime Date3 { get; set; }
        public DateTime Date4 { get; set; }
        public DateTime Date5 { get; set; }
        public string District { get; set; }
        public string Resolution { get; set; }
        public int PrimaryContractId { get; set; }
        public string ContractorName { get; set; }
        public string ContractWOId { get; set; }
        public string StreetName { get; set; }
        public double UnitsAccomplished { get; set; }
        public string UnitsAccompDesc { get; set; }
        public string LockedByDesktopUser { get; set; }
        public bool UnitsAccompDescLock { get; set; }
        public bool IsReactive { get; set; }
        public decimal Effort { get; set; }
        public int SupervisorSid { get; set; }
        public int RequestedBySid { get; set; }
        public int InitiatedBySid { get; set; }
        public int SubmitToSid { get; set; }
        public int SubmitToOpenBySid { get; set; }
        public int WorkCompletedBySid { get; set; }
        /// <summary>
        /// CancelledBySid is the only nullable int, so it can be null while the other Sid fields
        /// fall back to 0 when unset.
        /// </summary>
        public int? CancelledBySid { get; set; }
        public int ClosedBySid { get; set; }
        /// <summary>
        /// IsClosed, Cancel and Status are separate fields; nothing here derives one from another.
        /// </summary>
        public bool IsClosed { get; set; }
        public string ActivityZone { get; set; }
        public string Text11 { get; set; }
        public string Text12 { get; set; }
        public string Text13 { get; set; }
        public string Text14 { get; set; }
        public string Text15 { get; set; }
        public string Text16 { get; set; }
        public string Text17 { get; set; }
        public string Text18 { get; set; }
        public string Text19 { get; set; }
        public string Text20 { get; set; }
        public string InitiatedByApp { get; set; }
        #endregion

        /// <summary>
        /// Creates a T through Activator.CreateInstance, so T needs a public parameterless
        /// constructor or the call throws. It then copies each writable public property declared on
        /// T's direct base type, reading the value from this. Example: As&lt;WorkOrderImport&gt;()
        /// walks WorkOrderBase's properties, copying WorkOrderId, Status, the dates and the rest,
        /// while Instruction stays null and WorkOrderAttachments keeps the empty list from the
        /// constructor.
        /// </summary>
        public T As<T>()
        {
            Type thisType = typeof(T);
            object thisObject = Activator.CreateInstance(thisType);
            // BaseType is null only when T is object; then nothing is copied and a bare instance
            // is returned.
            if (thisType.BaseType != null)
            {
                // GetValue(this) needs this to be an instance of the declaring type, so the copy
                // works when T's direct base is WorkOrderBase or one of its own bases.
                foreach (PropertyInfo prop in thisType.BaseType.GetProperties())
                {
                    // Read-only properties are skipped because SetValue on them would throw.
                    if (prop.CanWrite)
                    {
                        prop.SetValue(thisObject, prop.GetValue(this, null), null);
                    }
                }
            }

            return (T)thisObject;
        }
    }
}
