/*
 * Finds charges in the fetched invoices whose contract id is not the id of any known workorder. It
 * returns one error per such charge, holding the customer's company name and the charge's service
 * name for the alarm email.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Melroro.Also.ImportInvoices.Models.Also;
using JalraTor.EntityFramework;

namespace Melroro.Also.ImportInvoices
{
    public class WorkorderValidator
    {
        private readonly List<workorder> _workorders;

        public WorkorderValidator(List<workorder> workorders)
        {
            _workorders = workorders;
        }

        public List<WorkorderValidationError> Validate(Customer[] customers)
        {
            var errors = new List<WorkorderValidationError>();

            foreach (var customer in customers)
            {
                errors.AddRange(
                    customer.Charges
                        .Where(charge =>
                            _workorders.All(x => x.id != Convert.ToInt32(charge.ContractId))).Select(charge =>
                            new WorkorderValidationError
                            {
                                Company = customer.CompanyName,
                                ServiceName = charge.ServiceName
                            }));
            }

            return errors;
        }
    }

    public class WorkorderValidationError
    {
        public string Company { get; set; }
        public string ServiceName { get; set; }
    }
}
