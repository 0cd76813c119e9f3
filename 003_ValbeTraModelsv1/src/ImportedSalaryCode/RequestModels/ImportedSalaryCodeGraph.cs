/*
 * Only tags ImportedSalaryCodeBase with the EntityName value imported_salarycode and declares no
 * members.
 */
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
using ValbeTra.Models.Attributes;
using ValbeTra.Models.v1.ImportedSalaryCode;

namespace ValbeTra.Models.v1.ImportedSalaryCode.RequestModels
{
    [EntityName("imported_salarycode")]
    public class ImportedSalaryCodeGraph : ImportedSalaryCodeBase
    {
    }
}
