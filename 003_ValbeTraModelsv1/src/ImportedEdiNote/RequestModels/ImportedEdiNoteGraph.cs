/*
 * Tags ImportedEdiNoteBase with the entity name "imported_edinote" and adds no members.
 */
using ValbeTra.Models.Attributes;

namespace ValbeTra.Models.v1.ImportedEdiNote.RequestModels
{
    [EntityName("imported_edinote")]
    public class ImportedEdiNoteGraph : ImportedEdiNoteBase
    {
    }
}
