/*
 * Tags ImportedContactBase with the entity name "imported_contact" and adds no members.
 */
using ValbeTra.Models.Attributes;

namespace ValbeTra.Models.v1.ImportedContact.RequestModels
{
    [EntityName("imported_contact")]
    public class ImportedContactGraph : ImportedContactBase
    {
    }
}
