/*
 * Links a Company id and a customer No to a Project0, Project1, Project2 triple, recording the
 * Salesman id and the Created time.
 */
using System;

namespace ValbeTra.Models.v1.ProjectCustomer
{
    public class ProjectCustomerBase
    {
        public int Id { get; set; }

        public int? Company { get; set; }

        public string No { get; set; }

        public int? Project0 { get; set; }

        public int? Project1 { get; set; }

        public int? Project2 { get; set; }

        public int? Salesman { get; set; }

        public DateTime? Created { get; set; }
    }
}
