/*
 * Adds no members to ImportedSupplierInvoiceBase; it only carries the EntityName attribute set to
 * imported_supplierinvoice.
 */
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
using ValbeTra.Models.Attributes;
using ValbeTra.Models.v1.ImportedSupplierInvoice;

namespace ValbeTra.Models.v1.ImportedSupplierInvoice.RequestModels
{
    [EntityName("imported_supplierinvoice")]
    public class ImportedSupplierInvoiceGraph : ImportedSupplierInvoiceBase
    {
    }
}
