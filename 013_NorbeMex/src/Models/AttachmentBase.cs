/*
 * Attachment fields shared by work order and request attachments; WorkOrderId ties each one to a
 * loaded work order.
 */
using System;

namespace NorbeMex.Models
{
    public class AttachmentBase
    {
        public int Id { get; set; }

        public string Attachment { get; set; }

        public string AttachedBy { get; set; }

        public DateTime DateTimeAttached { get; set; }

        public string Comments { get; set; }

        public int AttachedBySid { get; set; }

        public string WorkOrderId { get; set; }

    }
}
