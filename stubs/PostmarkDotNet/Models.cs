// Stand-in for the Postmark client library's message, response and bounce types: only the members
// Melroro.Postmark uses, named as the Postmark REST API names its JSON fields.
using System;
using System.Collections.Generic;
using Newtonsoft.Json;
using Newtonsoft.Json.Converters;

namespace PostmarkDotNet
{
    /// <summary>
    /// Only these fields are sent; the library's message also has Tag, ReplyTo, Headers, TrackLinks
    /// and more, which this stub cannot set.
    /// </summary>
    public class PostmarkMessage
    {
        public string From { get; set; }
        public string To { get; set; }
        public string Cc { get; set; }
        public string Bcc { get; set; }
        public string Subject { get; set; }
        public string HtmlBody { get; set; }
        public string TextBody { get; set; }
        public bool? TrackOpens { get; set; }
        public List<PostmarkMessageAttachment> Attachments { get; } = new List<PostmarkMessageAttachment>();

        /// <summary>
        /// contentType and contentId must be given here, while the library's AddAttachment defaults
        /// them to application/octet-stream and null.
        /// </summary>
        public void AddAttachment(byte[] content, string fileName, string contentType, string contentId)
        {
            Attachments.Add(new PostmarkMessageAttachment
            {
                Name = fileName, Content = Convert.ToBase64String(content), ContentType = contentType, ContentID = contentId
            });
        }
    }

    public class PostmarkMessageAttachment
    {
        public string Name { get; set; }
        public string Content { get; set; }
        public string ContentType { get; set; }
        public string ContentID { get; set; }
    }

    public enum PostmarkStatus
    {
        Unknown,
        Success,
        UserError,
        ServerError
    }

    public class PostmarkResponse
    {
        [JsonIgnore]
        public PostmarkStatus Status { get; set; }
        public string Message { get; set; }
        public int ErrorCode { get; set; }
        public Guid MessageID { get; set; }
        public DateTime SubmittedAt { get; set; }
    }

    public class PostmarkBounces
    {
        public List<PostmarkBounce> Bounces { get; set; }
    }

    public class PostmarkBounce
    {
        public string Email { get; set; }
        public string Description { get; set; }
        [JsonConverter(typeof(StringEnumConverter))]
        public PostmarkBounceType Type { get; set; }
    }

    /// <summary>The bounce types under the codes the service gives them (its TypeCode field).</summary>
    public enum PostmarkBounceType
    {
        HardBounce = 1,
        Transient = 2,
        Unsubscribe = 16,
        Subscribe = 32,
        AutoResponder = 64,
        AddressChange = 128,
        DnsError = 256,
        SpamNotification = 512,
        OpenRelayTest = 1024,
        Unknown = 2048,
        SoftBounce = 4096,
        VirusNotification = 8192,
        ChallengeVerification = 16384,
        BadEmailAddress = 100000,
        SpamComplaint = 100001,
        ManuallyDeactivated = 100002,
        Unconfirmed = 100003,
        Blocked = 100006,
        SMTPApiError = 100007,
        InboundError = 100008,
        DMARCPolicy = 100009,
        TemplateRenderingFailed = 100010
    }
}
