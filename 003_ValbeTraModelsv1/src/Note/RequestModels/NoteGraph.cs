/*
 * Adds nothing to NoteBase beyond the EntityName attribute with the value note.
 */
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
using ValbeTra.Models.Attributes;
using ValbeTra.Models.v1.Note;

namespace ValbeTra.Models.v1.Note.RequestModels
{
    [EntityName("note")]
    public class NoteGraph : NoteBase
    {
    }
}
