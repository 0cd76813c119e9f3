/*
 * Tests the customer import job and the order description cut. The import test serves two pages of
 * accounts from a local HTTP listener, chosen by the request's offset query value. It also gives
 * the job an in-memory Effort context by setting the job's private _db field through reflection,
 * then runs it. After the run it checks the requests sent, the config's error and sync time, and
 * the stored rows of both companies. The second test gives three descriptions to
 * ProjectAndOrder.TurncateDescription and compares the results.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using CalraTo.Import;
using CalraTo.Models;
using JalraTor.EntityFramework;
using Newtonsoft.Json;
using TestSupport;
using Xunit;

namespace CalraTo.Tests
{
    public class ImportTests
    {
        /// <summary>
        /// Builds one account as the API returns it; custom field 1 carries "556677-" plus the id,
        /// which the import stores as str_corporateno (see the check on rows[0]).
        /// </summary>
        private static object Account(int id, string name, params object[] addresses) => new
        {
            id, name, phone = "08-123", notes = "n" + id,
            custom = new[] { new { fieldId = 1, value = "556677-" + id } },
            addresses,
        };

        [Fact]
        public void CustomerImportPagesThroughTheAccountsAndStoresThemForTheCompany()
        {
            // Pages are keyed by the offset query value. Metadata total 3 with limit 2 means the
            // job must ask for offset 0 and then offset 2; the dictionary has no other key.
            var pages = new Dictionary<string, object>
            {
                ["0"] = new { data = new[] { Account(1, "Alfa AB", new { type = "Mail", address = "Box 1", city = "Solna", zipcode = "17000" }, new { type = "Invoice", address = "Storgatan 1", city = "Sthlm", zipcode = "11122" }), Account(2, new string('B', 60)) }, metadata = new { total = 3, limit = 2, offset = 0 } },
                ["2"] = new { data = new[] { Account(3, "Gamma AB") }, metadata = new { total = 3, limit = 2, offset = 2 } },
            };
            // Any path other than the accounts endpoint gets null from the handler.
            using (var server = new LocalHttpServer(r => r.Path == "/api/accounts/"
                ? LocalHttpServer.Text(JsonConvert.SerializeObject(pages[System.Web.HttpUtility.ParseQueryString(r.Query)["offset"]])) : null))
            using (var db = new Entities(Effort.DbConnectionFactory.CreateTransient()))
            {
                // str_parameter1 is the API base and str_parameter2 is the key that must come back
                // as the token query value on every request.
                var config = new external_sync_config { id = 4, int_company = 7, str_parameter1 = server.Url + "api/", str_parameter2 = "key", int_resourcetype = 216 };
                db.external_sync_config.Add(config);
                // This row already exists for company 7 under number 3 with another name; the
                // import must rename it rather than add a second number 3.
                db.imported_customer.Add(new imported_customer { int_company = 7, str_no = "3", str_assigner = "Old name" });
                // A row of another company with number 1 must be left untouched even though
                // account 1 is imported for company 7.
                db.imported_customer.Add(new imported_customer { int_company = 8, str_no = "1", str_assigner = "Other company" });
                db.SaveChanges();

                var job = new Customer("dsn", config);
                // The job uses this in-memory context, so the rows seeded above are what it reads
                // and what the test queries afterwards.
                typeof(Customer).GetField("_db", BindingFlags.NonPublic | BindingFlags.Instance).SetValue(job, db);
                job.Run();

                var queries = server.Requests.Select(r => System.Web.HttpUtility.ParseQueryString(r.Query)).ToList();
                // With total 3 and limit 2 the job fetches exactly two pages, in order.
                Assert.Equal(new[] { "0", "2" }, queries.Select(q => q["offset"]));
                Assert.All(queries, q => Assert.Equal("key", q["token"]));
                Assert.Null(config.str_syncerror);
                Assert.NotNull(config.time_sync);

                var rows = db.imported_customer.Where(x => x.int_company == 7).OrderBy(x => x.str_no).ToList();
                Assert.Equal(new[] { "1", "2", "3" }, rows.Select(x => x.str_no));
                // Account 1 has both a Mail and an Invoice address; only the Invoice one fills the
                // invoice fields.
                Assert.Equal(("Alfa AB", "556677-1", "Storgatan 1", "Sthlm", "11122"), (rows[0].str_assigner, rows[0].str_corporateno, rows[0].str_invoice_address1, rows[0].str_invoice_city, rows[0].str_invoice_postcode));
                // Account 2's 60-character name is stored cut to 50 characters.
                Assert.Equal(50, rows[1].str_assigner.Length);
                Assert.Equal("Gamma AB", rows[2].str_assigner);
                Assert.Equal("Other company", db.imported_customer.Single(x => x.int_company == 8).str_assigner);
            }
        }

        /// <summary>
        /// Case 1 is under 50 characters and is kept as is. In case 2 the digits after the last
        /// dash are kept, and the head is cut so the result is 42 + 8 = 50 characters. Case 3's
        /// suffix "-12a" is not all digits, so the text is simply cut at 50.
        /// </summary>
        [Theory]
        [InlineData("Kort beskrivning", "Kort beskrivning")]
        [InlineData("Installation av värmepump i villa på Storgatan i Solna kommun-1234567", "Installation av värmepump i villa på Storg-1234567")]
        [InlineData("Installation av värmepump i villa på Storgatan i Solna kommun-12a", "Installation av värmepump i villa på Storgatan i S")]
        public void OrderDescriptionsAreCutToFiftyKeepingANumberSuffix(string description, string expected)
        {
            Assert.Equal(expected, ProjectAndOrder.TurncateDescription(description));
        }
    }
}
