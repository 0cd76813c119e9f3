/*
 * Holds one note as settable properties with no logic. Date and MonthDate are strings, so no date
 * format is enforced, while Status, Deleted and Index are int?.
 */
using System;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace ValbeTra.Models.v1.Note
{
    public class NoteBase
    {
        public int Id { get; set; }
        public int? Tab { get; set; }
        public int? Client { get; set; }
        public string Date { get; set; }
        public int? Status { get; set; }
        public int? Deleted { get; set; }
        public string Content { get; set; }
        public int? Index { get; set; }
        public string MonthDate { get; set; }
        public int? NextAttester { get; set; }
    }
}
