// Stand-in for OpenPop's message headers (OpenPop is not served by any registry): the address
// headers the callers read, parsed by MimeKit.
using System.Collections.Generic;
using System.Linq;
using MimeKit;

namespace OpenPop.Mime.Header
{
    public class MessageHeader
    {
        internal MessageHeader(HeaderList headers)
        {
            To = Addresses(headers, HeaderId.To);
            Cc = Addresses(headers, HeaderId.Cc);
            From = Addresses(headers, HeaderId.From).FirstOrDefault();
        }

        public List<RfcMailAddress> To { get; }

        public List<RfcMailAddress> Cc { get; }

        public RfcMailAddress From { get; }

        private static List<RfcMailAddress> Addresses(HeaderList headers, HeaderId id)
        {
            var result = new List<RfcMailAddress>();
            // A header that does not parse adds nothing here, whereas OpenPop keeps such an
            // address as an RfcMailAddress whose MailAddress is null.
            foreach (var header in headers.Where(h => h.Id == id))
                if (InternetAddressList.TryParse(header.Value, out var list))
                    result.AddRange(list.Mailboxes.Select(m => new RfcMailAddress(m)));
            return result;
        }
    }

    public class RfcMailAddress
    {
        internal RfcMailAddress(MailboxAddress mailbox)
        {
            Address = mailbox.Address;
            MailAddress = new System.Net.Mail.MailAddress(mailbox.Address, mailbox.Name ?? "");
        }

        public string Address { get; }

        public System.Net.Mail.MailAddress MailAddress { get; }
    }
}
