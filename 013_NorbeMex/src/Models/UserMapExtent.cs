/*
 * Settable record for a named map extent tied to an int UserId, with an IsDefault flag, ApplyLevel
 * sharing and a modified time.
 */
using NorbeMex.Enums;
using System;

namespace NorbeMex.Models
{
    public class UserMapExtent
    {
        public int ExtentId { get; set; }
        public string ExtentName { get; set; }
        public int UserId { get; set; }
        public bool IsDefault { get; set; }
        public ApplyLevel SharedWithin { get; set; }
        public DateTime DateTimeModified { get; set; }
    }
}
