/*
 * Plain record for one scheme entry. It points at a resource through ResourceType and Resource
 * ids, has optional Parent, ScheduleInterval and Tab links, and carries nullable audit timestamps.
 */
using MelroroEnums.Schedule.v1;
using MelroroEnums.Scheme.v1;
using System;
using ValbeTra.Models.Attributes;

namespace ValbeTra.Models.v1.Scheme
{
    public class SchemeBase
    {
        public int Id { get; set; }
        public int? ResourceType { get; set; }
        public int? Resource { get; set; }
        public int? Parent { get; set; }
        /// <summary>
        /// Times are held as strings, so parsing and format checks happen wherever they are read,
        /// not here.
        /// </summary>
        public string TimeStart { get; set; }
        public string TimeEnd { get; set; }
        public string Comment { get; set; }
        public int? ScheduleInterval { get; set; }
        public int? Deleted { get; set; }
        public int? Category { get; set; }
        public DateTime? Created { get; set; }
        public DateTime? Modified { get; set; }
        public int? Serial { get; set; }
        public string ExchangeId { get; set; }
        public int? SessionId { get; set; }
        public string Start { get; set; }
        public string End { get; set; }
        public int? Tab { get; set; }
    }
}
