/*
 * Extends the Postmark client with a blocking call that reads one page of open events for a sent
 * message and returns it in the nested model types below. An Open holds the reader's client,
 * operating system and location as nested objects, and OpensListExtended pairs a page of opens
 * with a total count. The inherited members stay available, so one instance serves this call and
 * the base ones.
 */
using System;
using System.Collections.Generic;
using System.Net.Http;
using System.Threading.Tasks;
using PostmarkDotNet;

namespace Melroro.Postmark.Extensions
{
    public class PostmarkClientExtended : PostmarkClient
    {
        public PostmarkClientExtended(string serverToken, string apiBaseUri = "https://api.postmarkapp.com", int requestTimeoutInSeconds = 30) 
            : base(serverToken, apiBaseUri, requestTimeoutInSeconds) { }

        /// <summary>
        /// Offset and count select the page; ReadEmailStatusSync passes the message's receiver
        /// count as the page size.
        /// </summary>
        public OpensListExtended GetOpensListExtended(string messageId, int offset = 0, int count = 100)
        {
            var parameters = new Dictionary<string, object>
            {
                {"offset", offset},
                {"count", count}
            };

            // Task.Run runs the async request on the thread pool and GetResult blocks until it
            // completes, rethrowing any failure to the caller.
            return Task.Run(() => ProcessNoBodyRequestAsync<OpensListExtended>($"/messages/outbound/opens/{messageId}", parameters)).ConfigureAwait(true).GetAwaiter().GetResult();
        }
        public class Client
        {
            public string Name { get; set; }
            public string Company { get; set; }
            public string Family { get; set; }
        }

        public class OS
        {
            public string Name { get; set; }
            public string Company { get; set; }
            public string Family { get; set; }
        }

        public class Geo
        {
            public string CountryISOCode { get; set; }
            public string Country { get; set; }
            public string Coords { get; set; }
            public string IP { get; set; }
        }

        public class Open
        {
            public string RecordType { get; set; }
            public Client Client { get; set; }
            public OS OS { get; set; }
            public string Platform { get; set; }
            public string UserAgent { get; set; }
            public int ReadSeconds { get; set; }
            public Geo Geo { get; set; }
            public string MessageID { get; set; }
            public DateTime ReceivedAt { get; set; }
            public string Recipient { get; set; }
        }

        public class OpensListExtended
        {
            public int TotalCount { get; set; }
            public List<Open> Opens { get; set; }
        }

    }
}
