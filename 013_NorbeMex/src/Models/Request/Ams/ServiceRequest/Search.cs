/*
 * Groups optional filter values with no logic or validation: nullable flags, date bounds, relative
 * range values and value lists. Every value-type member is nullable and every list starts null, so
 * an unassigned member stays distinguishable from false, zero or an empty list, and any
 * combination can be set.
 */
using System;
using System.Collections.Generic;

namespace NorbeMex.Models.Request.Ams.ServiceRequest
{
    public class Search
    {
        public List<string> CallerEmail { get; set; }
        public bool? Canceled { get; set; }
        public bool? Closed { get; set; }
        /// <summary>
        /// Eight DateInvtDone members share one prefix: DateTime bounds, bool flags, double Last
        /// and Next values and an int Units; nothing here checks that Begin precedes End.
        /// </summary>
        public DateTime? DateInvtDoneBegin { get; set; }
        public DateTime? DateInvtDoneEnd { get; set; }
        public bool? DateInvtDoneIsNull { get; set; }
        public bool? DateInvtDoneNotInRange { get; set; }
        public bool? DateInvtDoneRangeIncludeCurrent { get; set; }
        public double? DateInvtDoneRangeLast { get; set; }
        public double? DateInvtDoneRangeNext { get; set; }
        public int? DateInvtDoneRangeUnits { get; set; }
        /// <summary>
        /// The DateSubmitTo group follows the same pattern with seven members.
        /// </summary>
        public DateTime? DateSubmitToBegin { get; set; }
        public bool? DateSubmitToIsNull { get; set; }
        public bool? DateSubmitToNotInRange { get; set; }
        public bool? DateSubmitToRangeIncludeCurrent { get; set; }
        public double? DateSubmitToRangeLast { get; set; }
        public double? DateSubmitToRangeNext { get; set; }
        public int? DateSubmitToRangeUnits { get; set; }
        public List<int> DispatchTo { get; set; }
        /// <summary>
        /// GISExtent is a separate type; only a reference is stored, null by default.
        /// </summary>
        public GISExtent Extent { get; set; }
        public bool? FieldInvtDone { get; set; }
        public bool? HasAttachment { get; set; }
        public bool? HasCase { get; set; }
        public bool? HasInspection { get; set; }
        public bool? HasWorkOrder { get; set; }
        public List<string> InitiatedByApp { get; set; }
        /// <summary>
        /// Nullable, so zero and unset are different values; no range is enforced here.
        /// </summary>
        public int? MaxResults { get; set; }
        public bool? PastDue { get; set; }
        public List<int> ProblemSid { get; set; }
        public List<int> RequestIds { get; set; }
        public List<string> Status { get; set; }
        public List<int> SubmitTo { get; set; }
        /// <summary>
        /// Text1 through Text20 are all string lists, listed alphabetically ignoring case, so
        /// Text10 to Text19 sit between Text1 and Text2.
        /// </summary>
        public List<string> Text1 { get; set; }
        public List<string> Text10 { get; set; }
        public List<string> Text11 { get; set; }
        public List<string> Text12 { get; set; }
        public List<string> Text13 { get; set; }
        public List<string> Text14 { get; set; }
        public List<string> Text15 { get; set; }
        public List<string> Text16 { get; set; }
        public List<string> Text17 { get; set; }
        public List<string> Text18 { get; set; }
        public List<string> Text19 { get; set; }
        public List<string> Text2 { get; set; }
        public List<string> Text20 { get; set; }
        public List<string> Text3 { get; set; }
        public List<string> Text4 { get; set; }
        public List<string> Text5 { get; set; }
        public List<string> Text6 { get; set; }
        public List<string> Text7 { get; set; }
        public List<string> Text8 { get; set; }
        public List<string> Text9 { get; set; }
    }
}
