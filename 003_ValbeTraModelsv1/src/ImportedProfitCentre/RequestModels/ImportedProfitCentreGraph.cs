/*
 * Declares no members of its own; it is ImportedProfitCentreBase plus the EntityName attribute
 * with the value imported_profitcentre.
 */
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
using ValbeTra.Models.Attributes;
using ValbeTra.Models.v1.ImportedProfitCentre;

namespace ValbeTra.Models.v1.ImportedProfitCentre.RequestModels
{
    [EntityName("imported_profitcentre")]
    public class ImportedProfitCentreGraph : ImportedProfitCentreBase
    {
    }
}
