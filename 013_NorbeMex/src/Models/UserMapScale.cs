/*
 * Stores a double Scale under a ScaleId for an int UserId, with an ApplyLevel sharing setting and
 * modified time.
 */
using NorbeMex.Enums;
using System;

namespace NorbeMex.Models
{
    public class UserMapScale
    {
        public int ScaleId { get; set; }
        public double Scale { get; set; }
        public int UserId { get; set; }
        public ApplyLevel SharedWithin { get; set; }
        public DateTime DateTimeModified { get; set; }
    }
}
