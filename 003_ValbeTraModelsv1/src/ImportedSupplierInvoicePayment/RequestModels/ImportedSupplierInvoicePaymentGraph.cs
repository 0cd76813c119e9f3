/*
 * Declares nothing of its own and only attaches the EntityName attribute, set to
 * imported_supplierinvoice_payment, to ImportedSupplierInvoicePaymentBase.
 */
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
using ValbeTra.Models.Attributes;
using ValbeTra.Models.v1.ImportedSupplierInvoicePayment;

namespace ValbeTra.Models.v1.ImportedSupplierInvoicePayment.RequestModels
{
    [EntityName("imported_supplierinvoice_payment")]
    public class ImportedSupplierInvoicePaymentGraph : ImportedSupplierInvoicePaymentBase
    {
    }
}
