/*
 * Flat settable property bag with no logic: location and comment strings, a custom field map, five
 * Date and five Num slots, twenty Text slots and several employee and status values. Most members
 * are nullable or reference types, but GetGisData, ProjectedStartDate and RequestId are
 * non-nullable and always carry a value.
 */
using System;
using System.Collections.Generic;

namespace NorbeMex.Models.Request.Ams.WorkOrder
{
    public class CreateFromServiceRequest
    {
        public string Address { get; set; }
        public string Comments { get; set; }
        /// <summary>
        /// Integer keys must be unique; Dictionary.Add throws on a duplicate key while the indexer
        /// overwrites the earlier value.
        /// </summary>
        public Dictionary<int, string> CustomFieldValues { get; set; }
        public DateTime? Date1 { get; set; }
        public DateTime? Date2 { get; set; }
        public DateTime? Date3 { get; set; }
        public DateTime? Date4 { get; set; }
        public DateTime? Date5 { get; set; }
        /// <summary>
        /// WorkOrderEntity is a separate type; the list is null unless assigned.
        /// </summary>
        public List<WorkOrderEntity> Entities { get; set; }
        public string EntityType { get; set; }
        public string ExpenseType { get; set; }
        public bool GetGisData { get; set; }
        public bool? GroupEntities { get; set; }
        public string InitiatedByApp { get; set; }
        public string Instructions { get; set; }
        public string Location { get; set; }
        public double? Num1 { get; set; }
        public double? Num2 { get; set; }
        public double? Num3 { get; set; }
        public double? Num4 { get; set; }
        public double? Num5 { get; set; }
        public string Priority { get; set; }
        /// <summary>
        /// Non-nullable DateTime: if never set it holds DateTime.MinValue rather than null, so it
        /// cannot be left out.
        /// </summary>
        public DateTime ProjectedStartDate { get; set; }
        public bool? Reactive { get; set; }
        public int? RequestedBy { get; set; }
        public int? RequestedBySid { get; set; }
        /// <summary>
        /// Non-nullable int, so an unset RequestId reads as 0.
        /// </summary>
        public int RequestId { get; set; }
        public string Stage { get; set; }
        public string Status { get; set; }
        public int? SubmitTo { get; set; }
        public int? SubmitToSid { get; set; }
        public int? Supervisor { get; set; }
        public int? SupervisorSid { get; set; }
        /// <summary>
        /// Text slots are in alphabetical order ignoring case, so Text10 through Text19 come
        /// between Text1 and Text2.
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
        public string WebServiceRequestId { get; set; }
        public string WOTemplateId { get; set; }
    }
}
