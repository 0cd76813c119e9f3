/*
 * Tests the invoice service client against a local HTTP server that hands out a session token and
 * answers invoice requests only when they carry that token in the Authenticate header. Two fetches
 * check that login happens once and its token is reused. They also check that repeated charges
 * collapse per account, and that charge dates span the billing month.
 */
using System;
using System.Linq;
using TestSupport;
using Xunit;

namespace Melroro.Also.Tests
{
    public class AlsoApiTests
    {
        [Fact]
        public void GetLatestInvoices_LogsInOnce_AndKeepsTheLargestChargePerAccountForTheBillingMonth()
        {
            // When the header is not exactly the token, the handler returns null instead of the
            // invoice JSON.
            using (var web = new LocalHttpServer(r => r.Path == "/GetSessionToken" ? LocalHttpServer.Text("\"tok123\"") :
                r.Headers["Authenticate"] != "CCPSessionId tok123" ? null : LocalHttpServer.Text(
                @"[{""CompanyName"":""Kund AB"",""CompanyAccountId"":7,""BillingInterval"":""2/2024"",""Charges"":[
                    {""AccountId"":1,""ServiceName"":""Office"",""ContractId"":""10"",""UDRCValue"":5},
                    {""AccountId"":1,""ServiceName"":""Office"",""ContractId"":""10"",""UDRCValue"":8},
                    {""AccountId"":2,""ServiceName"":""Backup"",""ContractId"":""11"",""UDRCValue"":1}]}]")))
            {
                var api = new AlsoApi(web.Url, "user", "secret");

                api.GetLatestInvoices();
                var customers = api.GetLatestInvoices();

                Assert.Equal(new[]
                {
                    "POST /GetSessionToken {\"username\":\"user\",\"password\":\"secret\"}",
                    "POST /getlatestinvoices {}",
                    "POST /getlatestinvoices {}"
                }, web.Requests.Select(r => r.ToString()));
                var charges = Assert.Single(customers).Charges;
                // Account 1 has charges of 5 and 8, and only 8 is kept; account 2 keeps its single
                // 1.
                Assert.Equal(new[] { 8m, 1m }, Array.ConvertAll(charges, c => c.UDRCValue));
                // BillingInterval "2/2024" gives 1 February to 29 February, since 2024 is a leap
                // year.
                Assert.Equal(new DateTime(2024, 2, 1), charges[0].ActualChargeStart);
                Assert.Equal(new DateTime(2024, 2, 29), charges[1].ActualChargeEnd);
            }
        }
    }
}
