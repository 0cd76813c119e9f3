// Stand-in for OpenPop's POP3 client (OpenPop is not served by any registry): the calls the
// callers make, handed on to MailKit's Pop3Client. Messages are numbered from 1, as the callers
// count them; deletions take effect when Disconnect ends the session.
using MailKit.Security;
using OpenPop.Mime;
using OpenPop.Mime.Header;

namespace OpenPop.Pop3
{
    public class Pop3Client
    {
        private readonly MailKit.Net.Pop3.Pop3Client client = new MailKit.Net.Pop3.Pop3Client();

        /// <summary>Connects in plain text, or with SSL from the start when useSsl is True.</summary>
        public void Connect(string hostname, int port, bool useSsl)
        {
            client.Connect(hostname, port, useSsl ? SecureSocketOptions.SslOnConnect : SecureSocketOptions.None);
        }

        public void Authenticate(string username, string password)
        {
            client.Authenticate(username, password);
        }

        public int GetMessageCount()
        {
            return client.Count;
        }

        public MessageHeader GetMessageHeaders(int messageNumber)
        {
            return new MessageHeader(client.GetMessageHeaders(messageNumber - 1));
        }

        public Message GetMessage(int messageNumber)
        {
            using (var stream = client.GetStream(messageNumber - 1))
            using (var copy = new System.IO.MemoryStream())
            {
                stream.CopyTo(copy);
                return new Message(copy.ToArray());
            }
        }

        public void DeleteMessage(int messageNumber)
        {
            client.DeleteMessage(messageNumber - 1);
        }

        public void Disconnect()
        {
            client.Disconnect(true);
        }
    }
}
