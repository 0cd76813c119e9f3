/*
 * Declares nothing of its own; it is MessageBase with the EntityName value message.
 */
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
using ValbeTra.Models.Attributes;
using ValbeTra.Models.v1.Message;

namespace ValbeTra.Models.v1.Message.RequestModels
{
    [EntityName("message")]
    public class MessageGraph : MessageBase
    {
    }
}
