/*
 * Models one billed charge and derives two values from its BillableParameter text: a line name
 * with quantity and unit, and the unit itself. Both are recomputed on every read, so they follow
 * later changes to BillableParameter, ServiceName or UDRCValue. A null BillableParameter makes
 * either read throw.
 */
using System;
using System.Text.RegularExpressions;

namespace Melroro.Also.ImportInvoices.Models.Also {
    public class Charge {
	    public string ServiceName { get; set; }
	    public string ServiceNameAndUnits => GetServiceNameAndUnits();
	    public string ServiceId { get; set; }
	    public int AccountId { get; set; }
	    public string PriceableItemDescription { get; set; }
	    public string MaterialNumber { get; set; }
	    public string BillableParameter { get; set; }
	    public string ContractId { get; set; }
	    public DateTime BillingStartDate { get; set; }
	    public string ActualChargeInterval { get; set; }
	    public DateTime ActualChargeStart { get; set; }
	    public DateTime ActualChargeEnd { get; set; }
	    public decimal Costs { get; set; }
	    public decimal CostsOfUnit { get; set; }
	    public decimal SalesPrice { get; set; }
	    public decimal SalesPriceOfUnit { get; set; }
	    public string Currency { get; set; }
	    public decimal UDRCValue { get; set; }
	    public string Unit => ParseUnit();

	    /// <summary>
	    /// The checks run in order, all case-insensitive, and the first match wins. Example: "CSP
	    /// licenses" with ServiceName "Office" and UDRCValue 3.50 gives "Office (3.5 st)". The
	    /// format drops trailing zeros and keeps up to five decimals.
	    /// </summary>
	    private string GetServiceNameAndUnits() {
		    var valueFormat = "0.#####";
		    if (BillableParameter.IndexOf("Storage quota (GB)", StringComparison.OrdinalIgnoreCase) >= 0) {
			    return $"{ServiceName} ({UDRCValue.ToString(valueFormat)} GB)";
		    }
				
		    if (BillableParameter.IndexOf("CSP licenses", StringComparison.OrdinalIgnoreCase) >= 0) {
			    return $"{ServiceName} ({UDRCValue.ToString(valueFormat)} st)";
		    }

		    if (BillableParameter.IndexOf("SPLA License Count", StringComparison.OrdinalIgnoreCase) >= 0) {
			    return $"{ServiceName} ({UDRCValue.ToString(valueFormat)} st)";
		    }

		    if (BillableParameter.IndexOf("license type=", StringComparison.OrdinalIgnoreCase) >= 0) {
			    // Everything after "license type=" becomes the suffix, so "license type=50 GB"
			    // yields "Service (50 GB)".
			    return $"{ServiceName} ({BillableParameter.Substring(BillableParameter.IndexOf("license type=", StringComparison.OrdinalIgnoreCase) + "license type=".Length)})";
		    }
		    
		    if (BillableParameter.IndexOf("Exchange Online", StringComparison.OrdinalIgnoreCase) >= 0) {
			    return $"{ServiceName} ({UDRCValue.ToString(valueFormat)} st)";
		    }

		    return $"{ServiceName}";
	    }
	    
	    /// <summary>
	    /// Only storage quotas and license types matching digits followed by " GB" give "GB"; every
	    /// other parameter falls back to "st".
	    /// </summary>
	    private string ParseUnit() {
		    if (BillableParameter.IndexOf("Storage quota (GB)", StringComparison.OrdinalIgnoreCase) >= 0) {
			    return "GB";
		    }
				
		    // The pattern may match anywhere in the text, and [0-9]* also accepts no digits at
		    // all.
		    if (Regex.IsMatch(BillableParameter, "license type=[0-9]* GB", RegexOptions.IgnoreCase)) {
			    return "GB";
		    }

		    return "st";
	    }
    }
}
