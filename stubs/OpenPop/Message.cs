// Stand-in for OpenPop's MIME message (OpenPop is not served by any registry): a mail parsed by
// MimeKit, with the parts and headers the callers read.
using System.Collections.Generic;
using System.IO;
using System.Linq;
using MimeKit;
using OpenPop.Mime.Header;

namespace OpenPop.Mime
{
    public class Message
    {
        private readonly MimeMessage message;

        /// <summary>Parses a whole mail as it came from the server.</summary>
        public Message(byte[] rawMessageContent)
        {
            RawMessage = rawMessageContent;
            using (var stream = new MemoryStream(rawMessageContent)) message = MimeMessage.Load(stream);
            Headers = new MessageHeader(message.Headers);
        }

        public byte[] RawMessage { get; }

        public MessageHeader Headers { get; }

        /// <summary>Every part that is an attachment or carries a file name.</summary>
        public List<MessagePart> FindAllAttachments()
        {
            return message.BodyParts.OfType<MimePart>()
                .Where(part => part.IsAttachment || !string.IsNullOrEmpty(part.FileName))
                .Select(part => new MessagePart(part)).ToList();
        }

        /// <summary>Every text body (plain, HTML, ...) that is not an attachment.</summary>
        public List<MessagePart> FindAllTextVersions()
        {
            return message.BodyParts.OfType<TextPart>()
                .Where(part => !part.IsAttachment)
                .Select(part => new MessagePart(part)).ToList();
        }
    }

    public class MessagePart
    {
        internal MessagePart(MimePart part)
        {
            FileName = part.FileName ?? "";
            using (var content = new MemoryStream())
            {
                part.Content?.DecodeTo(content);
                Body = content.ToArray();
            }
        }

        public string FileName { get; }

        /// <summary>The content, decoded from its transfer encoding.</summary>
        public byte[] Body { get; }

        public void Save(Stream stream)
        {
            stream.Write(Body, 0, Body.Length);
        }
    }
}
