/*
 * Only attaches the EntityName attribute, set to message_recipient, to MessageRecipientBase and
 * adds no members.
 */
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
using ValbeTra.Models.Attributes;
using ValbeTra.Models.v1.MessageRecipient;

namespace ValbeTra.Models.v1.MessageRecipient.RequestModels
{
    [EntityName("message_recipient")]
    public class MessageRecipientGraph : MessageRecipientBase
    {
    }
}
