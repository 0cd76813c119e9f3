/*
 * Checks the Entities context in two ways. The first opens Entities.ConnectToSqlServer and only
 * turns LINQ queries into T-SQL text, confirming that tables map to their dbo and ext schemas and
 * that columns map by name. The second seeds an in-memory Effort database with external_sync rows
 * and runs ExportHandler.CheckForSync with a recording handler. It then reads the stored rows back
 * to see which were handed over and how attempts and execution times changed.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using JalraTor.EntityFramework.Export;
using MelroroLibrary.Enums;
using Xunit;

namespace JalraTor.EntityFramework.Tests
{
    public class EntitiesTests
    {
        /// <summary>
        /// The queries below are only turned into SQL text with ToString and are never run.
        /// </summary>
        const string Dsn = "Data Source=127.0.0.1,1;Initial Catalog=melroro;User ID=u;Password=p";

        [Fact]
        public void ConnectToSqlServer_loads_the_embedded_model_and_translates_LINQ_to_TSQL()
        {
            using (var db = Entities.ConnectToSqlServer(Dsn))
            {
                string configs = db.external_sync_config.Where(x => x.int_company == 5).ToString();
                string workorders = db.workorder.Where(x => x.id == 7).Select(x => x.str_project).ToString();

                Assert.Contains("FROM [dbo].[external_sync_config] AS [Extent1]", configs);
                Assert.Contains("[Extent1].[int_company]", configs);
                Assert.Contains("FROM [ext].[workorder]", workorders);
            }
        }

        /// <summary>
        /// This is the shape of the handler CheckForSync receives: the connection string, the sync
        /// configuration and one external_sync row.
        /// </summary>
        private delegate void ExportDelegate(string dsn, external_sync_config syncConfig, external_sync externalSync);

        [Fact]
        public void CheckForSync_runs_the_due_rows_of_the_company_and_types_and_counts_the_attempt()
        {
            var now = DateTime.Now;
            using (var db = new Entities(Effort.DbConnectionFactory.CreateTransient()))
            {
                // Each row's str_data names its case. For company 1 and the two requested types,
                // the test expects "due" and "throws" to run, "retry" to run after 11 minutes but
                // "waiting" not after 5, and "after" to run at its third attempt. Completed rows,
                // int_noretry rows, rows at four attempts, type 9 and company 2 are skipped.
                var rows = new List<external_sync>
                {
                    new external_sync { str_data = "due", int_company = 1, int_objecttype = 2 },
                    new external_sync { str_data = "other type", int_company = 1, int_objecttype = 9 },
                    new external_sync { str_data = "other company", int_company = 2, int_objecttype = 2 },
                    new external_sync { str_data = "completed", int_company = 1, int_objecttype = 2, time_completed = now },
                    new external_sync { str_data = "waiting", int_company = 1, int_objecttype = 8, int_attempts = 1, time_executed = now.AddMinutes(-5) },
                    new external_sync { str_data = "retry", int_company = 1, int_objecttype = 8, int_attempts = 1, time_executed = now.AddMinutes(-11) },
                    new external_sync { str_data = "no retry", int_company = 1, int_objecttype = 2, int_attempts = 1, int_noretry = 1, time_executed = now.AddDays(-1) },
                    new external_sync { str_data = "given up", int_company = 1, int_objecttype = 2, int_attempts = 4, time_executed = now.AddDays(-2) },
                    new external_sync { str_data = "throws", int_company = 1, int_objecttype = 2 },
                    new external_sync { str_data = "after", int_company = 1, int_objecttype = 8, int_attempts = 3, time_executed = now.AddHours(-21) },
                };
                db.external_sync.AddRange(rows);
                db.SaveChanges();

                var config = new external_sync_config { id = 3, int_company = 1 };
                var seen = new List<string>();
                ExportDelegate handler = (dsn, cfg, row) =>
                {
                    Assert.Same(config, cfg);
                    seen.Add(row.str_data);
                    // A failing handler on one row does not stop later rows, since "after" is
                    // still seen.
                    if (row.str_data == "throws") throw new InvalidOperationException("export failed");
                };

                ExportHandler.CheckForSync(db, "dsn", config, new List<ExternalSyncObjectType> { ExternalSyncObjectType.Invoice, ExternalSyncObjectType.ExportTimereport }, handler);

                Assert.Equal(new[] { "due", "retry", "throws", "after" }, seen);
                // AsNoTracking reads the values from the store, so these assertions show that
                // CheckForSync saved its updates.
                var stored = db.external_sync.AsNoTracking().ToDictionary(x => x.str_data);
                // A null counter becomes 1 and the execution time is set to the run time. Rows
                // that run add one attempt (1 to 2, 3 to 4), and skipped rows keep theirs.
                Assert.Equal(1, stored["due"].int_attempts);
                Assert.True(stored["due"].time_executed >= now);
                Assert.Equal(2, stored["retry"].int_attempts);
                Assert.Equal(4, stored["after"].int_attempts);
                Assert.Null(stored["other type"].int_attempts);
                Assert.Equal(1, stored["waiting"].int_attempts);
            }
        }
    }
}
