/*
 * Holds a customer's charges. Each read of Charges keeps one charge per AccountId, the one with
 * the largest UDRCValue, and stamps it with the whole month named by BillingInterval.
 */
using System;
using System.Collections.Generic;
using System.Linq;

namespace Melroro.Also.ImportInvoices.Models.Also {
    public class Customer {
        public string CompanyName { get; set; }
        public int CompanyAccountId { get; set; }
        public string BillingInterval { get; set; }

        private Charge[] _charges;

		    public Customer() {
					  _charges = new Charge[0];
			  }

		    public Charge[] Charges {
			    get => GetCharges();
			    set => _charges = value;
		    }

		    private Charge[] GetCharges() {
					// BillingInterval must read "month/year"; a missing part or non-numeric text
					// throws, and month 2 of a leap year ends on day 29.
					var month = Convert.ToInt32(BillingInterval.Split('/')[0]);
					var year = Convert.ToInt32(BillingInterval.Split('/')[1]);
					var startDate = new DateTime(year, month, 1);
					var endDate = new DateTime(year, month, DateTime.DaysInMonth(year, month));
			    var filteredCharges = new List<Charge>();

			    // Sorting by descending UDRCValue makes the first charge kept for each account the
			    // largest. Ties keep the earlier one because OrderByDescending is stable. The
			    // stored charges themselves get the new dates.
			    foreach (var charge in _charges.OrderByDescending(x => x.UDRCValue)) {
				    if (!filteredCharges.Any(x => x.AccountId == charge.AccountId)) {
							charge.ActualChargeStart = startDate;
							charge.ActualChargeEnd = endDate;
				    	filteredCharges.Add(charge);
				    }
			    }
			    return filteredCharges.ToArray();
			}
    }
}
