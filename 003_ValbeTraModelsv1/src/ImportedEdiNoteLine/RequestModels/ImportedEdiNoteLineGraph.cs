/*
 * Tags ImportedEdiNoteLineBase with the entity name "imported_edinote_line" and adds no members.
 */
using ValbeTra.Models.Attributes;

namespace ValbeTra.Models.v1.ImportedEdiNoteLine.RequestModels
{
    [EntityName("imported_edinote_line")]
    public class ImportedEdiNoteLineGraph : ImportedEdiNoteLineBase
    {
    }
}
