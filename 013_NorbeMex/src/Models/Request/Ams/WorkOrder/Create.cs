using System;
using System.Collections.Generic;

namespace NorbeMex.Models.Request.Ams.WorkOrder
{
    /// <summary>
    /// Body for creating a work order. Most fields are nullable or strings, so a field left out
    /// arrives as null and can be told apart from a value that was sent. ProjectedStartDate is a
    /// non-nullable DateTime, so if it is left out it holds DateTime.MinValue, not null. GetGisData
    /// is also a plain bool and is false by default. CustomFieldValues keys are integer
    /// user-defined field ids. This is the only create body with City, District, MapPage, Shop,
    /// StreetName, TileNo, X, Y and Zip. Text1 to Text20 are listed in string order (Text1, Text10
    /// … Text19, Text2, Text20, Text3 …), so no field is missing from the list. Keep this class in
    /// step with CreateFromInspection and CreateFromParent when shared fields change.
    /// </summary>
    public class Create
    {
        /// <summary>
        /// An address value.
        /// </summary>
        public string Address { get; set; }
        /// <summary>
        /// An city value.
        /// </summary>
        public string City { get; set; }
        /// <summary>
        /// An comments value.
        /// </summary>
        public string Comments { get; set; }
        /// <summary>
        /// An dictionary containing the user defined field Id and the value.
        /// </summary>
        public Dictionary<int, string> CustomFieldValues { get; set; }
        /// <summary>
        /// An Date1 value.
        /// </summary>
        public DateTime? Date1 { get; set; }
        /// <summary>
        /// An Date2 value.
        /// </summary>
        public DateTime? Date2 { get; set; }
        /// <summary>
        /// An Date3 value.
        /// </summary>
        public DateTime? Date3 { get; set; }
        /// <summary>
        /// An Date4 value.
        /// </summary>
        public DateTime? Date4 { get; set; }
        /// <summary>
        /// An Date5 value.
        /// </summary>
        public DateTime? Date5 { get; set; }
        /// <summary>
        /// An district value.
        /// </summary>
        public string District { get; set; }
        /// <summary>
        /// An list of entities. These are the the assets/id's to add onto the work order
        /// </summary>
        public List<WorkOrderEntity> Entities { get; set; }
        /// <summary>
        /// An entity type value. The type of asset/entities being created on the work order.
        /// </summary>
        public string EntityType { get; set; }
        /// <summary>
        /// An expense type value.
        /// </summary>
        public string ExpenseType { get; set; }
        /// <summary>
        /// This is typically false.
        /// </summary>
        public bool GetGisData { get; set; }
        /// <summary>
        /// True or false to group the entities on the work order.
        /// </summary>
        public bool? GroupEntities { get; set; }
        /// <summary>
        /// An initiate by app value. Typically this is an empty string.
        /// </summary>
        public string InitiatedByApp { get; set; }
        /// <summary>
        /// An instructions value.
        /// </summary>
        public string Instructions { get; set; }
        /// <summary>
        /// An location value.
        /// </summary>
        public string Location { get; set; }
        /// <summary>
        /// An map page value.
        /// </summary>
        public string MapPage { get; set; }
        /// <summary>
        /// An Number 1 value.
        /// </summary>
        public double? Num1 { get; set; }
        /// <summary>
        /// An Number 2 value.
        /// </summary>
        public double? Num2 { get; set; }
        /// <summary>
        /// An Number 3 value.
        /// </summary>
        public double? Num3 { get; set; }
        /// <summary>
        /// An Number 4 value.
        /// </summary>
        public double? Num4 { get; set; }
        /// <summary>
        /// An Number 5 value.
        /// </summary>
        public double? Num5 { get; set; }
        /// <summary>
        /// An priority value.
        /// </summary>
        public string Priority { get; set; }
        /// <summary>
        /// An projected start date value.
        /// </summary>
        public DateTime ProjectedStartDate { get; set; }
        /// <summary>
        /// True or false if this is a reactive work order.
        /// </summary>
        public bool? Reactive { get; set; }
        /// <summary>
        /// An requested by value.
        /// </summary>
        public int? RequestedBy { get; set; }
        /// <summary>
        /// An requested by sid value.
        /// </summary>
        public int? RequestedBySid { get; set; }
        /// <summary>
        /// An shop value.
        /// </summary>
        public string Shop { get; set; }
        /// <summary>
        /// An stage value.
        /// </summary>
        public string Stage { get; set; }
        /// <summary>
        /// An status value.
        /// </summary>
        public string Status { get; set; }
        /// <summary>
        /// An streetaname value.
        /// </summary>
        public string StreetName { get; set; }
        /// <summary>
        /// An submit to value.
        /// </summary>
        public int? SubmitTo { get; set; }
        /// <summary>
        /// An submit to sid value.
        /// </summary>
        public int? SubmitToSid { get; set; }
        /// <summary>
        /// A supervisor value.
        /// </summary>
        public int? Supervisor { get; set; }
        /// <summary>
        /// An supervisor sid value.
        /// </summary>
        public int? SupervisorSid { get; set; }
        /// <summary>
        /// A text 1 value.
        /// </summary>
        public string Text1 { get; set; }
        /// <summary>
        /// A text 10 value.
        /// </summary>
        public string Text10 { get; set; }
        /// <summary>
        /// A text 11 value.
        /// </summary>
        public string Text11 { get; set; }
        /// <summary>
        /// A text 12 value.
        /// </summary>
        public string Text12 { get; set; }
        /// <summary>
        /// A text 13 value.
        /// </summary>
        public string Text13 { get; set; }
        /// <summary>
        /// A text 14 value.
        /// </summary>
        public string Text14 { get; set; }
        /// <summary>
        /// A text 15 value.
        /// </summary>
        public string Text15 { get; set; }
        /// <summary>
        /// A text 16 value.
        /// </summary>
        public string Text16 { get; set; }
        /// <summary>
        /// A text 17 value.
        /// </summary>
        public string Text17 { get; set; }
        /// <summary>
        /// A text 18 value.
        /// </summary>
        public string Text18 { get; set; }
        /// <summary>
        /// A text 19 value.
        /// </summary>
        public string Text19 { get; set; }
        /// <summary>
        /// A text 2 value.
        /// </summary>
        public string Text2 { get; set; }
        /// <summary>
        /// A text 20 value.
        /// </summary>
        public string Text20 { get; set; }
        /// <summary>
        /// A text 3 value.
        /// </summary>
        public string Text3 { get; set; }
        /// <summary>
        /// A text 4 value.
        /// </summary>
        public string Text4 { get; set; }
        /// <summary>
        /// A text 5 value.
        /// </summary>
        public string Text5 { get; set; }
        /// <summary>
        /// A text 6 value.
        /// </summary>
        public string Text6 { get; set; }
        /// <summary>
        /// A text 7 value.
        /// </summary>
        public string Text7 { get; set; }
        /// <summary>
        /// A text 8 value.
        /// </summary>
        public string Text8 { get; set; }
        /// <summary>
        /// A text 9 value.
        /// </summary>
        public string Text9 { get; set; }
        /// <summary>
        /// A til no value.
        /// </summary>
        public string TileNo { get; set; }
        /// <summary>
        /// A web service request id value.
        /// </summary>
        public string WebServiceRequestId { get; set; }
        /// <summary>
        /// A work order template id value.
        /// </summary>
        public string WOTemplateId { get; set; }
        /// <summary>
        /// An X value.
        /// </summary>
        public double? X { get; set; }
        /// <summary>
        /// An Y value.
        /// </summary>
        public double? Y { get; set; }
        /// <summary>
        /// A zip value.
        /// </summary>
        public string Zip { get; set; }
    }
}
