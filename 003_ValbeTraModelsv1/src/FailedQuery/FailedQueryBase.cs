/*
 * Holds one stored query text with its Id and an optional Executed time, which stays null until
 * set.
 */
using System;
using ValbeTra.Models.Attributes;

namespace ValbeTra.Models.v1.FailedQuery
{
    public class FailedQueryBase
    {
        public int Id { get; set; }
        public string Query { get; set; }
        public DateTime? Executed { get; set; }
    }
}
