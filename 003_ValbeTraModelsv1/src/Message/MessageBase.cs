/*
 * Models one message as settable properties with no logic; Sent and Due are nullable dates, and
 * Flags and Deleted are int?.
 */
using System;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace ValbeTra.Models.v1.Message
{
    public class MessageBase
    {
        public int Id { get; set; }
        public int? Author { get; set; }
        public int? Flags { get; set; }
        public string Subject { get; set; }
        public string Message { get; set; }
        public DateTime? Sent { get; set; }
        public DateTime? Due { get; set; }
        public int? Deleted { get; set; }
    }
}
