/*
 * One history entry: a Description, an int Progress, a Timestamp and any Error text.
 */
using System;

namespace ValbeTra.Models.v1.UpdateHistory
{
    public class UpdateHistoryBase
    {
        public int Id { get; set; }

        public string Description { get; set; }

        public int? Progress { get; set; }

        public DateTime? Timestamp { get; set; }

        public string Error { get; set; }
    }
}
