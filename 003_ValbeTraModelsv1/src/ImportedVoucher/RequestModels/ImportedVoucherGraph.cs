/*
 * Only tags ImportedVoucherBase with the EntityName value imported_voucher and declares no
 * members.
 */
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
using ValbeTra.Models.Attributes;
using ValbeTra.Models.v1.ImportedVoucher;

namespace ValbeTra.Models.v1.ImportedVoucher.RequestModels
{
    [EntityName("imported_voucher")]
    public class ImportedVoucherGraph : ImportedVoucherBase
    {
    }
}
