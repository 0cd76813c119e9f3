/*
 * One contact on a work order: Name, Phone, Email and Position, with the Workorder and Creator
 * ids, a SessionId and timestamps.
 */
using System;

namespace ValbeTra.Models.v1.WorkorderContact
{
    public class WorkorderContactBase
    {
        public int Id { get; set; }

        public int? Workorder { get; set; }

        public int? Creator { get; set; }

        public string Name { get; set; }

        public string Phone { get; set; }

        public string Email { get; set; }

        public string Position { get; set; }

        public DateTime? Created { get; set; }

        public DateTime? Modified { get; set; }

        public int? SessionId { get; set; }
    }
}
