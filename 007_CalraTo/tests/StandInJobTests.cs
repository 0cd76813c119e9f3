using System;
using System.Collections.Generic;
using System.Linq;
using System.Web;
using JalraTor.EntityFramework;
using Newtonsoft.Json;
using TestSupport;
using Xunit;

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

        private static string Dsn => Environment.GetEnvironmentVariable("STANDIN_DSN")
            ?? "Data Source=127.0.0.1,14330;Initial Catalog=melroro;User ID=sa;Password=standin";

        private readonly int company = new Random().Next(100000, 900000);
        private readonly Dictionary<string, object> answers = new Dictionary<string, object>();
        private readonly LocalHttpServer server;

        public StandInJobTests()
        {
            server = new LocalHttpServer(r =>
            {
                switch (r.Path)
                {
                    case "/files/resources/download/internal/5": return new byte[] { 37, 80, 68, 70 };
                    case "/vb/Authentication/token": return LocalHttpServer.Text("{\"access_token\":\"a\",\"token_type\":\"Bearer\",\"expires_in\":3600}");
                    case "/vb/FileManager/FileExists": return LocalHttpServer.Text("false");
                    case "/vb/FileManager/Upload": return LocalHttpServer.Text("\"ok\"");
                }
                return answers.TryGetValue(r.Path, out object value) ? LocalHttpServer.Text(JsonConvert.SerializeObject(new { data = value })) : null;
            });
        }

        public void Dispose() => server.Dispose();

        private external_sync_config Run(int resourceType, string aliases = null, params object[] rows)
        {
            int id;
            using (var db = Entities.ConnectToSqlServer(Dsn))
            {
                var config = new external_sync_config
                {
                    int_company = company, int_resourcetype = resourceType, int_status = 1, str_name = "calrato",
                    str_parameter1 = server.Url + "api/", str_parameter2 = "key", str_parameter4 = server.Url + "files/",
                    str_parameter5 = server.Url + "vb/", str_parameter6 = "vu", str_parameter9 = "vp", str_parameter7 = aliases,
                    str_parameter10 = "3", str_parameter11 = "0",
                };
                db.external_sync_config.Add(config);
                foreach (var row in rows) db.Set(row.GetType()).Add(row);
                db.SaveChanges();
                id = config.id;
            }
            using (var db = Entities.ConnectToSqlServer(Dsn))
            {
                SyncHandler.Run(Dsn, db.external_sync_config.Single(x => x.id == id));
                var stored = db.external_sync_config.AsNoTracking().Single(x => x.id == id);
                Assert.True(stored.str_syncerror == null, stored.str_syncerror);
                Assert.NotNull(stored.time_sync);
                return stored;
            }
        }

        [Fact]
        public void ArticleImportAddsAndRenamesTheCompanysImportedArticles()
        {
            answers["/api/products/"] = new[] { new { id = 10, name = "Skruv M8" }, new { id = 11, name = "Mutter" } };

            Run(208, null, new imported_article { int_company = company, str_no = "10", str_name = "Skruv" });

            Assert.Equal("active=1", HttpUtility.ParseQueryString(server.Requests.Single().Query).ToString().Replace("token=key&", ""));
            using (var db = Entities.ConnectToSqlServer(Dsn))
                Assert.Equal(new[] { "10 Skruv M8", "11 Mutter" }, db.imported_article.Where(x => x.int_company == company).OrderBy(x => x.str_no).ToList().Select(x => x.str_no + " " + x.str_name));
        }

        [Fact]
        public void MelroroArticleImportCreatesArticlesInTheirCategoryAndLinksThemToTheCompany()
        {
            string no = company.ToString();
            int categoryValue;
            using (var db = Entities.ConnectToSqlServer(Dsn))
            {
                if (!db.object_property.Any(x => x.str_name == "article_category"))
                {
                    db.object_property.Add(new object_property { str_name = "article_category" });
                    db.SaveChanges();
                }
                int property = db.object_property.First(x => x.str_name == "article_category").id;
                var value = db.object_value.Add(new object_value { int_property = property, str_name = "Fästelement", str_parameter = "x=1&upsales=" + no });
                db.SaveChanges();
                categoryValue = value.id;
            }
            answers["/api/products/"] = new[] { new { id = company, name = "Skruv", listPrice = 12.5, category = new { id = company } } };

            Run(211);

            using (var db = Entities.ConnectToSqlServer(Dsn))
            {
                var article = db.article.Single(x => x.str_no == no);
                Assert.Equal(("Skruv", 12.5m, categoryValue), (article.str_name, article.dec_price.Value, article.int_category.Value));
                Assert.Equal(article.id, db.article_imported_link.Single(x => x.int_company == company && x.str_imported_articleno == no).int_article);
            }
        }
    }
}
