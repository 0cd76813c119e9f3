/*
 * Runs whole sync jobs through SyncHandler against a shared SQL Server database and a local HTTP
 * listener. The listener answers the token, file-exists, upload and download paths with fixed
 * replies. It answers any path in the answers dictionary with that value wrapped as {"data": ...},
 * so each test fills answers before calling Run. Run writes a config plus seed rows with one
 * context and runs the job with a config loaded by a second context. It then rereads the config
 * and fails on any stored sync error or a missing sync time. Each test then queries the rows the
 * job wrote.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Web;
using JalraTor.EntityFramework;
using Newtonsoft.Json;
using TestSupport;
using Xunit;
using static JalraTor.EntityFramework.Tests.StandIn;

namespace CalraTo.Tests
{
    /// <summary>
    /// The jobs that open their own connection, through CalraTo.SyncHandler as the program's
    /// dispatcher calls it, on the SQL Server stand-in (stubs/SqlServer/standin.sh starts it;
    /// STANDIN_DSN overrides where it listens) and a local listener for the CRM and file APIs.
    /// Each test keeps to its own company and numbers, since the database is shared.
    /// </summary>
    public class StandInJobTests : IDisposable
    {
        // Effort hooks into EF's configuration when it first loads, which must come before EF's first use here.
        static StandInJobTests() => System.Runtime.CompilerServices.RuntimeHelpers.RunClassConstructor(typeof(Effort.DbConnectionFactory).TypeHandle);

        /// <summary>
        /// A random company in 100000–899999 keeps each test's rows apart in the shared database.
        /// Several tests also use it as an article number, a category id and an order id.
        /// </summary>
        private readonly int company = new Random().Next(100000, 900000);
        /// <summary>
        /// Answers keyed by request path, filled by each test before Run.
        /// </summary>
        private readonly Dictionary<string, object> answers = new Dictionary<string, object>();
        private readonly LocalHttpServer server;

        public StandInJobTests()
        {
            // Each test instance gets its own listener, and Dispose stops it.
            server = new LocalHttpServer(r =>
            {
                switch (r.Path)
                {
                    // The download of file 5 returns a fixed four-byte body; file 5 is the one
                    // listed for the order test.
                    case "/files/resources/download/internal/5": return new byte[] { 37, 80, 68, 70 };
                    // Token reply with a bearer token valid for 3600 seconds.
                    case "/vb/Authentication/token": return LocalHttpServer.Text("{\"access_token\":\"a\",\"token_type\":\"Bearer\",\"expires_in\":3600}");
                    // Always reports the file as absent; the order test then expects exactly one
                    // upload request.
                    case "/vb/FileManager/FileExists": return LocalHttpServer.Text("false");
                    case "/vb/FileManager/Upload": return LocalHttpServer.Text("\"ok\"");
                }
                // Paths not in answers get null.
                return answers.TryGetValue(r.Path, out object value) ? LocalHttpServer.Text(JsonConvert.SerializeObject(new { data = value })) : null;
            });
        }

        public void Dispose() => server.Dispose();

        /// <summary>
        /// resourceType selects the job, aliases go to str_parameter7, and rows are any entities to
        /// seed, each added to the set of its own runtime type.
        /// </summary>
        private external_sync_config Run(int resourceType, string aliases = null, params object[] rows)
        {
            int id;
            using (var db = Entities.ConnectToSqlServer(Dsn))
            {
                // str_parameter1, 4 and 5 point at the listener under the api, files and vb
                // prefixes that the handler above serves.
                var config = new external_sync_config
                {
                    int_company = company, int_resourcetype = resourceType, int_status = 1, str_name = "calrato",
                    str_parameter1 = server.Url + "api/", str_parameter2 = "key", str_parameter4 = server.Url + "files/",
                    str_parameter5 = server.Url + "vb/", str_parameter6 = "vu", str_parameter9 = "vp", str_parameter7 = aliases,
                    str_parameter10 = "3", str_parameter11 = "0",
                };
                db.external_sync_config.Add(config);
                // Seed rows are saved in the same SaveChanges as the config.
                foreach (var row in rows) db.Set(row.GetType()).Add(row);
                db.SaveChanges();
                // The id is only known after SaveChanges, and the second context finds the config
                // again by it.
                id = config.id;
            }
            // A separate context gives SyncHandler a config that the first context is not
            // tracking.
            using (var db = Entities.ConnectToSqlServer(Dsn))
            {
                SyncHandler.Run(Dsn, db.external_sync_config.Single(x => x.id == id));
                // AsNoTracking reads the row afresh, so values the job wrote through its own
                // connection are seen instead of the already tracked instance.
                var stored = db.external_sync_config.AsNoTracking().Single(x => x.id == id);
                // The stored error text becomes the failure message.
                Assert.True(stored.str_syncerror == null, stored.str_syncerror);
                Assert.NotNull(stored.time_sync);
                return stored;
            }
        }

        [Fact]
        public void ArticleImportAddsAndRenamesTheCompanysImportedArticles()
        {
            // Product 10 matches the seeded row "Skruv" and must be renamed; product 11 is new and
            // must be added.
            answers["/api/products/"] = new[] { new { id = 10, name = "Skruv M8" }, new { id = 11, name = "Mutter" } };

            Run(208, null, new imported_article { int_company = company, str_no = "10", str_name = "Skruv" });

            // Exactly one request was sent; removing the leading token pair must leave only
            // active=1, so the token is expected first in the query.
            Assert.Equal("active=1", HttpUtility.ParseQueryString(server.Requests.Single().Query).ToString().Replace("token=key&", ""));
            using (var db = Entities.ConnectToSqlServer(Dsn))
                Assert.Equal(new[] { "10 Skruv M8", "11 Mutter" }, db.imported_article.Where(x => x.int_company == company).OrderBy(x => x.str_no).ToList().Select(x => x.str_no + " " + x.str_name));
        }

        [Fact]
        public void MelroroArticleImportCreatesArticlesInTheirCategoryAndLinksThemToTheCompany()
        {
            // The company number doubles as the product id, the category id and the expected
            // article number.
            string no = company.ToString();
            int categoryValue;
            using (var db = Entities.ConnectToSqlServer(Dsn))
            {
                // The property is created only once, since other runs share the database.
                if (!db.object_property.Any(x => x.str_name == "article_category"))
                {
                    db.object_property.Add(new object_property { str_name = "article_category" });
                    db.SaveChanges();
                }
                int property = db.object_property.First(x => x.str_name == "article_category").id;
                // The category's str_parameter names this company as the external category id. The
                // product below uses that id, and the article must end up in this category value.
                var value = db.object_value.Add(new object_value { int_property = property, str_name = "Fästelement", str_parameter = "x=1&upsales=" + no });
                db.SaveChanges();
                categoryValue = value.id;
            }
            // The list price 12.5 is expected as the article price; the EUR currency entry must
            // not replace it.
            answers["/api/products/"] = new[] { new { id = company, name = "Skruv", listPrice = 12.5, category = new { id = company }, currencies = new[] { new { currency = "EUR", price = 1.15 } } } };

            Run(211);

            using (var db = Entities.ConnectToSqlServer(Dsn))
            {
                var article = db.article.Single(x => x.str_no == no);
                Assert.Equal(("Skruv", 12.5m, categoryValue), (article.str_name, article.dec_price.Value, article.int_category.Value));
                // The created article is linked to the company under its imported number.
                Assert.Equal(article.id, db.article_imported_link.Single(x => x.int_company == company && x.str_imported_articleno == no).int_article);
            }
        }

        [Fact]
        public void OrderImportCreatesProjectWorkOrderLinesAndWriteBackAndCopiesTheFiles()
        {
            // Gives a project number in 1000–1999, e.g. company 123456 gives 456 + 1000 = 1456.
            int project1 = company % 1000 + 1000;
            // Custom fields by id. Field 13 holds the project number and a city-like name that the
            // aliases map to an office. Fields 20 and 26 become the project and work order start
            // days, and fields 9 and 34 the working site and contact person.
            var custom = new Dictionary<int, string>
            {
                [13] = $"{project1} Ort{company}", [20] = "2024-05-02", [26] = "2024-05-06", [9] = "Storgatan 1", [34] = "Anna Ek", [17] = "Lund",
            };
            // The second order has only an id, and a workorder with that external reference is
            // seeded in Run.
            answers["/api/orders/"] = new object[]
            {
                new { id = company, description = "Värmepump", date = "2024-05-01", notes = "Ring först", currency = "EUR", currencyRate = 11.42,
                      client = new { id = company, name = "Kund AB" }, user = new { name = "Säljare", email = "s@example.com" },
                      custom = custom.Select(c => new { fieldId = c.Key, value = c.Value }),
                      orderRow = new[] { new { productId = 77, quantity = 2.0, price = 100.0, discount = 10.0, product = new { name = "Pump" } } } },
                new { id = company + 1 },
            };
            // The account's phone is expected as the work order's buyer phone.
            answers["/api/accounts/"] = new[] { new { id = company, phone = "040-1" } };
            // The order's file list; file 5 is downloaded and must be uploaded under the project's
            // folder.
            answers["/files/files/"] = new[] { new { id = 5, filename = "offert.pdf", mimetype = "application/pdf" } };

            // projectview is a table on the stand-in, not a view over project: rows are laid ready for
            // the ids the next projects will get, and removed afterwards.
            int next;
            // Adding a project shows the current identity, so projectview rows are inserted for
            // the next 20 ids the job's projects may get.
            using (var db = Entities.ConnectToSqlServer(Dsn))
            {
                var reserve = db.project.Add(new project { int_company = company });
                db.SaveChanges();
                next = reserve.id + 1;
                for (int id = next; id < next + 20; id++)
                    db.Database.ExecuteSqlCommand("insert into projectview (id, int_company) values (@p0, @p1)", id, company);
                // Product 77 is linked to an article with a unit of its own, not the fallback "st".
                if (!db.object_property.Any(x => x.str_name == "article_unit"))
                    db.object_property.Add(new object_property { str_name = "article_unit" });
                db.SaveChanges();
                // The unit value's int_no equals the article's int_unit, which is how the line is
                // expected to get unit number company and unit text "m".
                db.object_value.Add(new object_value { int_property = db.object_property.First(x => x.str_name == "article_unit").id, int_no = company, str_name = "m" });
                var article = db.article.Add(new article { str_no = "p" + company, int_unit = company });
                db.SaveChanges();
                // Links product 77 of this company to that article.
                db.article_imported_link.Add(new article_imported_link { int_company = company, str_imported_articleno = "77", int_article = article.id });
                db.SaveChanges();
            }
            // The finally block removes this company's projectview rows even when an assertion
            // fails.
            try
            {
                // The first alias line maps office Kontor-<company> to names that include
                // Ort<company>, the text in custom field 13. The second line must not match
                // anything.
                Run(210, $"Kontor-{company}=Annan,Ort{company}\r\nOther=x",
                new office { str_name = $"Kontor-{company}" },
                new workorder { int_company = company, str_external_reference = (company + 1).ToString() });

            using (var db = Entities.ConnectToSqlServer(Dsn))
            {
                // The new work order is found by the first order's id as external reference.
                var wo = db.workorder.Single(x => x.int_company == company && x.str_external_reference == company.ToString());
                var project = db.project.Single(x => x.int_company == company && x.int_project1 == project1);
                int office = db.office.Single(x => x.str_name == "Kontor-" + company).id;
                // Project and work order share project1, project2 and the project string.
                Assert.Equal((project1, project1, project.int_project2, project.str_project), (project.int_project1.Value, wo.int_project1.Value, wo.int_project2, wo.str_project));
                // Both get the office chosen through the aliases.
                Assert.Equal((office, office), (project.int_office.Value, wo.int_office.Value));
                Assert.Equal((new DateTime(2024, 5, 2), new DateTime(2024, 5, 6)), (project.time_start.Value, wo.time_start.Value));
                // Fixed values on the work order: external system "Upsales", status 6 and order
                // type 3, plus the custom fields and the account phone.
                Assert.Equal(("Upsales", 6, 3, "Storgatan 1", "Anna Ek", "040-1"), (wo.str_external_system, wo.int_status.Value, wo.int_ordertype.Value, wo.str_workingsite, wo.str_contactperson, wo.str_buyerphone));
                // The order row becomes exactly one manual pre-invoice line with product number,
                // name, quantity, price and discount copied.
                var line = db.preinvoice_line_manual.Single(x => x.int_workorder == wo.id);
                Assert.Equal(("77", "Pump", 2m, 100m, 10m), (line.str_article_no, line.str_name, line.dec_quantity.Value, line.dec_price.Value, line.dec_discount.Value));
                Assert.Equal((company, "m"), (line.int_unit.Value, line.str_unit));
                // One write-back row is queued for the company, for object type 1 and task 0,
                // carrying the project id.
                var writeBack = db.external_sync.Single(x => x.int_company == company);
                Assert.Equal((1, 0, project.id.ToString()), (writeBack.int_objecttype.Value, writeBack.int_task.Value, writeBack.int_writebackid));
                Assert.Contains($"<int_company>{company}</int_company>", writeBack.str_data);
                var upload = server.Requests.Single(r => r.Path == "/vb/FileManager/Upload");
                // The upload query holds the encoded path project/<project string>/filer; compared
                // without case since the encoded hex digits may differ in case.
                Assert.Contains($"project%2f{HttpUtility.UrlEncode(project.str_project)}%2ffiler", upload.Query, StringComparison.OrdinalIgnoreCase);
                Assert.Contains("filename=\"offert.pdf\"", upload.Body);
            }
            }
            finally
            {
                // Runs on a new context, since the one above is already disposed.
                using (var db = Entities.ConnectToSqlServer(Dsn))
                    db.Database.ExecuteSqlCommand("delete from projectview where int_company = @p0", company);
            }
        }
    }
}
