/*
 * Holds an imported EDI note header: supplier, date, references, order number and status, linked
 * to resource, salesman, supplier, workorder and three project slots.
 */
using System;
using ValbeTra.Models.Attributes;

namespace ValbeTra.Models.v1.ImportedEdiNote
{
    public class ImportedEdiNoteBase
    {
        public int Id { get; set; }
        public int? Company { get; set; }
        public string SupplierName { get; set; }
        public DateTime? Date { get; set; }
        public string Reference { get; set; }
        public string OrderMarking { get; set; }
        public string OrderNumber { get; set; }
        public DateTime? Created { get; set; }
        public int? ResourceType { get; set; }
        public int? Resource { get; set; }
        public int? Salesman { get; set; }
        /// <summary>
        /// Created and Imported are separate nullable times; the type sets neither.
        /// </summary>
        public DateTime? Imported { get; set; }
        public int? Status { get; set; }
        public int? Supplier { get; set; }
        public int? Workorder { get; set; }
        public int? Project0 { get; set; }
        public int? Project1 { get; set; }
        public int? Project2 { get; set; }
    }
}
