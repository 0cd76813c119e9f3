/*
 * Models one imported project as a flat set of settable properties with no logic or validation.
 * The project dates are typed as strings, while Created and Modified are typed as DateTime?, so
 * only the latter two are guaranteed to hold a real date or null.
 */
using System;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace ValbeTra.Models.v1.ImportedProject
{
    public class ImportedProjectBase
    {
        public int Id { get; set; }
        public int? Company { get; set; }
        public string CodeOfProject { get; set; }
        public string Name { get; set; }
        /// <summary>
        /// These three dates are kept as raw text, so whatever string is assigned is stored
        /// unchanged and this class enforces no format.
        /// </summary>
        public string DateOfBeginning { get; set; }
        public string DateOfEnd { get; set; }
        public string DateOfClosure { get; set; }
        public string ResponsibleOfProject { get; set; }
        public string CustomerNumber { get; set; }
        public string CustomerName { get; set; }
        public string OurOrderNumber { get; set; }
        public string CustomerOrderNumber { get; set; }
        public string CustomerReferenceName { get; set; }
        public string Telephone { get; set; }
        public string Fax { get; set; }
        public string NoteAboutWorkplace { get; set; }
        public string NoteAboutWorkplace2 { get; set; }
        public string Note1 { get; set; }
        public string Note2 { get; set; }
        public string Note3 { get; set; }
        public string Note4 { get; set; }
        public string ChartOfAccountsType { get; set; }
        /// <summary>
        /// Closed is an int? rather than a bool, so any integer or null is accepted and no allowed
        /// range is set here.
        /// </summary>
        public int? Closed { get; set; }
        public DateTime? Created { get; set; }
        public DateTime? Modified { get; set; }
        public int? NoDelete { get; set; }
        public Guid? GuidId { get; set; }
    }
}
