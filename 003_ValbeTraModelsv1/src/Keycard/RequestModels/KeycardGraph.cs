/*
 * Declares no members; it is KeycardBase with the EntityName value keycard.
 */
using ValbeTra.Models.Attributes;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace ValbeTra.Models.v1.Keycard.RequestModels
{
    [EntityName("keycard")]
    public class KeycardGraph : KeycardBase
    {
    }
}
