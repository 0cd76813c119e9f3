/*
 * Collects optional filter values with no logic of its own. Six date fields (ActualFinish,
 * ActualStart, DateSubmitTo, ProjectedFinish, ProjectedStart and TaskActualFinish) each get the
 * same eight-member group of bounds, flags and range values; the rest are flags, id lists and ten
 * Text slots. Every value type is nullable and every list starts null, so any subset can be set.
 */
using System;
using System.Collections.Generic;

namespace NorbeMex.Models.Request.Ams.WorkOrder
{
    public class Search
    {
        /// <summary>
        /// Begin and End are DateTime bounds, IsNull, NotInRange and RangeIncludeCurrent are bool
        /// flags, RangeLast and RangeNext are doubles and RangeUnits is an int; nothing here checks
        /// that Begin precedes End or that range values are positive.
        /// </summary>
        public DateTime? ActualFinishDateBegin { get; set; }
        public DateTime? ActualFinishDateEnd { get; set; }
        public bool? ActualFinishDateIsNull { get; set; }
        public bool? ActualFinishDateNotInRange { get; set; }
        public bool? ActualFinishDateRangeIncludeCurrent { get; set; }
        public double? ActualFinishDateRangeLast { get; set; }
        public double? ActualFinishDateRangeNext { get; set; }
        public int? ActualFinishDateRangeUnits { get; set; }
        /// <summary>
        /// Same eight-member layout as the ActualFinishDate group.
        /// </summary>
        public DateTime? ActualStartDateBegin { get; set; }
        public DateTime? ActualStartDateEnd { get; set; }
        public bool? ActualStartDateIsNull { get; set; }
        public bool? ActualStartDateNotInRange { get; set; }
        public bool? ActualStartDateRangeIncludeCurrent { get; set; }
        public double? ActualStartDateRangeLast { get; set; }
        public double? ActualStartDateRangeNext { get; set; }
        public int? ActualStartDateRangeUnits { get; set; }
        /// <summary>
        /// Nullable, so three states are possible: true, false and unset.
        /// </summary>
        public bool? Canceled { get; set; }
        public bool? Closed { get; set; }
        /// <summary>
        /// DateSubmitTo group, same eight-member shape.
        /// </summary>
        public DateTime? DateSubmitToBegin { get; set; }
        public DateTime? DateSubmitToEnd { get; set; }
        public bool? DateSubmitToIsNull { get; set; }
        public bool? DateSubmitToNotInRange { get; set; }
        public bool? DateSubmitToRangeIncludeCurrent { get; set; }
        public double? DateSubmitToRangeLast { get; set; }
        public double? DateSubmitToRangeNext { get; set; }
        public int? DateSubmitToRangeUnits { get; set; }
        /// <summary>
        /// DomainIds and SubmitTo hold integer ids while the other id lists hold strings; adding
        /// the wrong element type fails at compile time.
        /// </summary>
        public List<int> DomainIds { get; set; }
        /// <summary>
        /// EntityType with EntityUids and FeatureType with FeatureUids form two parallel
        /// type-plus-list pairs.
        /// </summary>
        public string EntityType { get; set; }
        public List<string> EntityUids { get; set; }
        /// <summary>
        /// GISExtent is a separate type stored by reference; null by default.
        /// </summary>
        public GISExtent Extent { get; set; }
        public string FeatureType { get; set; }
        public List<string> FeatureUids { get; set; }
        public bool? HasAttachment { get; set; }
        public bool? HasCase { get; set; }
        public bool? HasInspection { get; set; }
        public bool? HasRequest { get; set; }
        public List<string> InitiatedByApp { get; set; }
        /// <summary>
        /// Nullable, so unset is distinct from zero; no bound is enforced here.
        /// </summary>
        public int? MaxResults { get; set; }
        public bool? PastDue { get; set; }
        /// <summary>
        /// The ProjectedFinishDate and ProjectedStartDate groups repeat the eight-member layout.
        /// </summary>
        public DateTime? ProjectedFinishDateBegin { get; set; }
        public DateTime? ProjectedFinishDateEnd { get; set; }
        public bool? ProjectedFinishDateIsNull { get; set; }
        public bool? ProjectedFinishDateNotInRange { get; set; }
        public bool? ProjectedFinishDateRangeIncludeCurrent { get; set; }
        public double? ProjectedFinishDateRangeLast { get; set; }
        public double? ProjectedFinishDateRangeNext { get; set; }
        public int? ProjectedFinishDateRangeUnits { get; set; }
        public DateTime? ProjectedStartDateBegin { get; set; }
        public DateTime? ProjectedStartDateEnd { get; set; }
        public bool? ProjectedStartDateIsNull { get; set; }
        public bool? ProjectedStartDateNotInRange { get; set; }
        public bool? ProjectedStartDateRangeIncludeCurrent { get; set; }
        public double? ProjectedStartDateRangeLast { get; set; }
        public double? ProjectedStartDateRangeNext { get; set; }
        public int? ProjectedStartDateRangeUnits { get; set; }
        public List<string> Status { get; set; }
        public List<int> SubmitTo { get; set; }
        /// <summary>
        /// TaskActualFinishDate group, again eight members; TaskAssignedTo and TaskStatus follow as
        /// integer and string lists.
        /// </summary>
        public DateTime? TaskActualFinishDateBegin { get; set; }
        public DateTime? TaskActualFinishDateEnd { get; set; }
        public bool? TaskActualFinishDateIsNull { get; set; }
        public bool? TaskActualFinishDateNotInRange { get; set; }
        public bool? TaskActualFinishDateRangeIncludeCurrent { get; set; }
        public double? TaskActualFinishDateRangeLast { get; set; }
        public double? TaskActualFinishDateRangeNext { get; set; }
        public int? TaskActualFinishDateRangeUnits { get; set; }
        public List<int> TaskAssignedTo { get; set; }
        public List<string> TaskStatus { get; set; }
        /// <summary>
        /// Only ten Text lists here, Text1 to Text10, in alphabetical order ignoring case, so
        /// Text10 follows Text1.
        /// </summary>
        public List<string> Text1 { get; set; }
        public List<string> Text10 { get; set; }
        public List<string> Text2 { get; set; }
        public List<string> Text3 { get; set; }
        public List<string> Text4 { get; set; }
        public List<string> Text5 { get; set; }
        public List<string> Text6 { get; set; }
        public List<string> Text7 { get; set; }
        public List<string> Text8 { get; set; }
        public List<string> Text9 { get; set; }
        /// <summary>
        /// Nullable flag, so unset differs from false.
        /// </summary>
        public bool? Unattached { get; set; }
        public List<string> WorkOrderIds { get; set; }
        public List<string> WOTemplateIds { get; set; }
    }
}
