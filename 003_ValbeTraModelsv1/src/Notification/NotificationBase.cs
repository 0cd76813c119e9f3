/*
 * Models one notification as settable properties with no logic. Date and Acknowledged are nullable
 * dates, so an unset Acknowledged stays null.
 */
using System;
using System.Linq;

namespace ValbeTra.Models.v1.Notification
{
    /// <summary>
    /// Derived from the Notification SQL Table
    /// </summary>
    public class NotificationBase
    {
        public int Id { get; set; }
        public int? Type { get; set; }
        public int? Salesman { get; set; }
        public int? Resource { get; set; }
        public DateTime? Date { get; set; }
        public DateTime? Acknowledged { get; set; }
        public string Text { get; set; }
    }
}
