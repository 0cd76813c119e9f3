/*
 * Flat timereport record linking a work order, salesman, category and vehicle by id, with a
 * Status, text fields, times and per-status dates. It also nests a full WorkorderBase, and the
 * response Search model adds the lines.
 */
using ValbeTra.Models.Attributes;
using MelroroLibrary.Enums;
using System;

namespace ValbeTra.Models.v1.Timereport
{
    public class TimereportBase
    {
        /// <summary>
        /// PK
        /// </summary>
        [Default]
        public int Id { get; set; }

        public int? WorkorderId { get; set; }
        
        public int? SalesmanId { get; set; }

        [Default]
        public string Description { get; set; }

        public DateTime? Date { get; set; }

        public int? CategoryId { get; set; }

        public TimereportStatus? Status { get; set; }

        public DateTime? Created { get; set; }

        public DateTime? Modified { get; set; }

        public string Comment { get; set; }

        public string Other { get; set; }

        public string Diary { get; set; }

        /// <summary>
        /// Starttime and Endtime are strings, unlike Date above, so any time arithmetic needs
        /// parsing first.
        /// </summary>
        public string Starttime { get; set; }

        public string Endtime { get; set; }

        public bool? Mobile { get; set; }

        public int? NextattesterId { get; set; }

        public string Invoicetext { get; set; }

        public int? VehicleId { get; set; }

        /// <summary>
        /// Six nullable status dates; nothing in this class sets them when Status changes.
        /// </summary>
        public DateTime? StatusSubmitted { get; set; }

        public DateTime? StatusCertified { get; set; }

        public DateTime? StatusFail { get; set; }

        public DateTime? StatusStarted { get; set; }

        public DateTime? StatusCanceled { get; set; }

        public DateTime? StatusWaiting { get; set; }

        public int? Breakminutes { get; set; }

        /// <summary>
        /// Nested object kept beside WorkorderId; nothing here keeps the two in step.
        /// </summary>
        public Workorder.WorkorderBase Workorder { get; set; }
    }
}
