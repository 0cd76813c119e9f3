/*
 * Tags ImportedAccountBase with the entity name "imported_account" and adds no members.
 */
using ValbeTra.Models.Attributes;

namespace ValbeTra.Models.v1.ImportedAccount.RequestModels
{
    [EntityName("imported_account")]
    public class ImportedAccountGraph : ImportedAccountBase
    {
    }
}
