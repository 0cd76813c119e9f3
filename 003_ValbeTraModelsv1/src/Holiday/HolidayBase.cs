/*
 * Holds one named holiday date with created and modified times, all nullable except Id.
 */
using System;
using ValbeTra.Models.Attributes;

namespace ValbeTra.Models.v1.Holiday
{
    public class HolidayBase
    {
        public int Id { get; set; }
        public string HolidayName { get; set; }
        public DateTime? HolidayDate { get; set; }
        public DateTime? Created { get; set; }
        public DateTime? Modified { get; set; }
    }
}
