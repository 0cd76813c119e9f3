/*
 * Declares no members; this is ImportedSupplierBase carrying the EntityName attribute with the
 * value imported_supplier.
 */
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
using ValbeTra.Models.Attributes;
using ValbeTra.Models.v1.ImportedSupplier;

namespace ValbeTra.Models.v1.ImportedSupplier.RequestModels
{
    [EntityName("imported_supplier")]
    public class ImportedSupplierGraph : ImportedSupplierBase
    {
    }
}
