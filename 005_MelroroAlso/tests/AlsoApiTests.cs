using System;
using System.Collections.Generic;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading.Tasks;
using Xunit;

namespace Melroro.Also.Tests
{
    public class AlsoApiTests
    {
        [Fact]
        public void GetLatestInvoices_LogsInOnce_AndKeepsTheLargestChargePerAccountForTheBillingMonth()
        {
            var listener = new TcpListener(IPAddress.Loopback, 0);
            listener.Start();
            var baseUrl = $"http://127.0.0.1:{((IPEndPoint)listener.LocalEndpoint).Port}/";
            listener.Stop();
            var requests = new List<string>();
            using (var http = new HttpListener())
            {
                http.Prefixes.Add(baseUrl);
                http.Start();
                Task.Run(() =>
                {
                    for (var i = 0; i < 3; i++)
                    {
                        var context = http.GetContext();
                        var body = new StreamReader(context.Request.InputStream).ReadToEnd();
                        requests.Add($"{context.Request.Url.AbsolutePath} {context.Request.Headers["Authenticate"]} {body}");
                        var reply = context.Request.Url.AbsolutePath == "/GetSessionToken" ? "\"tok123\"" :
                            @"[{""CompanyName"":""Kund AB"",""CompanyAccountId"":7,""BillingInterval"":""2/2024"",""Charges"":[
                                {""AccountId"":1,""ServiceName"":""Office"",""ContractId"":""10"",""UDRCValue"":5},
                                {""AccountId"":1,""ServiceName"":""Office"",""ContractId"":""10"",""UDRCValue"":8},
                                {""AccountId"":2,""ServiceName"":""Backup"",""ContractId"":""11"",""UDRCValue"":1}]}]";
                        var bytes = Encoding.UTF8.GetBytes(reply);
                        context.Response.ContentType = "application/json";
                        context.Response.OutputStream.Write(bytes, 0, bytes.Length);
                        context.Response.Close();
                    }
                });
                var api = new AlsoApi(baseUrl, "user", "secret");

                api.GetLatestInvoices();
                var customers = api.GetLatestInvoices();

                Assert.Equal(new[]
                {
                    "/GetSessionToken  {\"username\":\"user\",\"password\":\"secret\"}",
                    "/getlatestinvoices CCPSessionId tok123 {}",
                    "/getlatestinvoices CCPSessionId tok123 {}"
                }, requests);
                var charges = Assert.Single(customers).Charges;
                Assert.Equal(new[] { 8m, 1m }, Array.ConvertAll(charges, c => c.UDRCValue));
                Assert.Equal(new DateTime(2024, 2, 1), charges[0].ActualChargeStart);
                Assert.Equal(new DateTime(2024, 2, 29), charges[1].ActualChargeEnd);
            }
        }
    }
}
