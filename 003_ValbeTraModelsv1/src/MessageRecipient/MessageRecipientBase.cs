/*
 * Holds one message recipient as settable properties, with Message and Salesman kept as int?
 * numbers and Read as a nullable date.
 */
using System;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace ValbeTra.Models.v1.MessageRecipient
{
    public class MessageRecipientBase
    {
        public int Id { get; set; }
        public int? Message { get; set; }
        public int? Salesman { get; set; }
        public DateTime? Read { get; set; }
        public int? Deleted { get; set; }
    }
}
