/*
 * Runs the whole import through SyncHandler.Run on a SQL Server database, with one local HTTP
 * server playing both the invoice service and the web app. The test seeds a workorder, a sync
 * config, the base URL setting, the unit property and a system salesman. It then checks that the
 * run leaves no sync error and stamps the sync time. It also checks that a manual line and an
 * article were stored for the new charge, and that the web app's price update page was called with
 * the salesman's hash and the line id.
 */
using System;
using System.Linq;
using JalraTor.EntityFramework;
using TestSupport;
using Xunit;
using static JalraTor.EntityFramework.Tests.StandIn;

namespace Melroro.Also.Tests
{
    /// <summary>The import as the program starts it, on the SQL Server stand-in (stubs/SqlServer/standin.sh).</summary>
    public class SyncHandlerTests
    {
        // Effort hooks into EF's configuration when it first loads, which must come before EF's first
        // use here, as the Effort tests of this assembly may run at the same time.
        static SyncHandlerTests() => System.Runtime.CompilerServices.RuntimeHelpers.RunClassConstructor(typeof(Effort.DbConnectionFactory).TypeHandle);

        [Fact]
        public void Run_StoresTheNewChargeAsAManualLineAndAsksTheWebAppToPriceIt()
        {
            // A random article number lets Single find this run's rows in a database that keeps
            // rows from earlier runs.
            var articleNo = "ALSO-" + Guid.NewGuid().ToString("N").Substring(0, 8);
            // The handler reads workorderId when a request arrives, so the JSON carries the id
            // assigned at SaveChanges, not this 0.
            int workorderId = 0;
            // Any path other than the two service calls gets "OK", which covers the price update
            // request.
            using (var web = new LocalHttpServer(r => LocalHttpServer.Text(
                r.Path == "/GetSessionToken" ? "\"tok123\"" :
                r.Path != "/getlatestinvoices" ? "OK" :
                @"[{""CompanyName"":""Kund AB"",""CompanyAccountId"":7,""BillingInterval"":""2/2024"",""Charges"":[
                    {""AccountId"":1,""ServiceName"":""Office 365"",""MaterialNumber"":""" + articleNo + @""",""BillableParameter"":""CSP licenses"",
                     ""ContractId"":""" + workorderId + @""",""BillingStartDate"":""2024-02-01"",""CostsOfUnit"":60,""SalesPriceOfUnit"":80,""UDRCValue"":3}]}]")))
            {
                // Parameters 1 to 4 hold the service URL, user, password and alarm recipient.
                var config = new external_sync_config { int_resourcetype = (int)ResourceType.ImportInvoices, str_parameter1 = web.Url,
                    str_parameter2 = "user", str_parameter3 = "secret", str_parameter4 = "larm@firma.se" };
                string hash;
                using (var db = Entities.ConnectToSqlServer(Dsn))
                {
                    var workorder = new workorder();
                    db.workorder.Add(workorder);
                    db.external_sync_config.Add(config);
                    // Old base URL rows are removed so that only the row pointing at this server
                    // remains.
                    db.meta_setting.RemoveRange(db.meta_setting.Where(x => x.str_property == "system_base_full_url"));
                    db.meta_setting.Add(new meta_setting { str_property = "system_base_full_url", str_value = web.Url + "app" });
                    // These rows may already exist from an earlier run, so they are added only
                    // when missing.
                    if (!db.object_property.Any(x => x.str_name == "article_unit")) db.object_property.Add(new object_property { str_name = "article_unit" });
                    if (!db.salesman.Any(x => x.str_username == "system")) db.salesman.Add(new salesman { str_username = "system", str_quicklogin_hash = "hash-1" });
                    db.SaveChanges();
                    workorderId = workorder.id;
                    // The hash is read back from the database because an existing system salesman
                    // may carry a different hash than "hash-1".
                    hash = db.salesman.First(x => x.str_username == "system").str_quicklogin_hash;
                }

                SyncHandler.Run(Dsn, config);

                using (var db = Entities.ConnectToSqlServer(Dsn))
                {
                    var row = db.external_sync_config.Single(x => x.id == config.id);
                    Assert.Null(row.str_syncerror);
                    Assert.NotNull(row.time_sync);
                    var line = db.preinvoice_line_manual.Single(x => x.str_article_no == articleNo);
                    Assert.Equal(new object[] { workorderId, 0m, 60m, 3m, "st", "2024-02-01", new DateTime(2024, 2, 29) },
                        new object[] { line.int_workorder, line.dec_price, line.dec_pricebuy, line.dec_quantity, line.str_unit, line.time_date, line.time_end });
                    Assert.Equal(2, db.article.Single(x => x.str_no == articleNo).int_producttype);
                    // The base URL setting ends in "app", so the price update path starts with
                    // /app/.
                    Assert.Contains($"GET /app/manualline_priceupdate.asp?hash={hash}&id={line.id}", web.Requests.Select(r => r.ToString()));
                }
            }
        }
    }
}
