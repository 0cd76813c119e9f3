/*
 * Holds one batch time entry: username, date, workorder, article number, quantity, description and
 * session, plus an optional TimeReport link.
 */
using MelroroEnums.Document.v1;
using System;
using ValbeTra.Models.Attributes;

namespace ValbeTra.Models.v1.TimereportBatch
{
    public class TimereportBatchBase
    {
        public int Id { get; set; }
        public string Username { get; set; }
        /// <summary>
        /// The date is a string, so no format is enforced here.
        /// </summary>
        public string Date { get; set; }
        public int? Workorder { get; set; }
        public string ArticleNo { get; set; }
        public decimal? Quantity { get; set; }
        public string Description { get; set; }
        public int? SessionId { get; set; }
        public DateTime? Created { get; set; }
        public int? TimeReport { get; set; }
    }
}
