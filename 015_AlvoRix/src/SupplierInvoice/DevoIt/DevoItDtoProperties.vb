Namespace SupplierInvoice.DevoIt
''' <summary>
''' These are the basefields send from DevoIt. Maybe all is not used.
''' 
''' </summary>
Public Enum DevoItDtoProperties
	''' <summary>
	''' The values are set explicitly and have gaps: 11 to 14 and 16 to 26 are unused. New members
	''' need explicit values, and existing ones must keep theirs.
	''' </summary>
	CompanyNumber = 0
	''' <remarks> Size: 20</remarks>
	InvoiceNumber = 1
	''' <remarks> Date format: YYYY/MM/DD</remarks>
	InvoiceDate = 2
	''' <remarks> Date format: YYYY/MM/DD</remarks>
	InvoiceScanningDate = 3
	''' <remarks> Date format: YYYY/MM/DD</remarks>
	InvoiceDueDate = 4
	''' <remarks> Size: 3</remarks>
    Currency = 5
    InvoiceTotalAmmount = 6
    InvoiceVatAmmount = 7
    InvoiceNetAmmount = 8
	''' <remarks> Size: 20</remarks>
	InvoicePlusGiro = 9
	''' <remarks> Size: 20</remarks>
	InvoiceBankGiro = 10
	''' <remarks> Size: 20</remarks>
	Reference = 15
	''' <remarks> Size: 5</remarks>
	Customer = 27
	''' <remarks> This is "Ja" or "Nej"</remarks>
	Reminder = 28
	ImageFile = 29
End Enum
End Namespace
