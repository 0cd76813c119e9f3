/*
 * Runs the EF6 model against a live SQL Server at StandIn.Dsn. One test writes an
 * external_sync_config row, then reads, updates and rereads it. Each step uses a fresh context, so
 * the values come from the server and not from a context's tracked objects. The other test checks
 * that a failing query surfaces a SqlException somewhere in the exception chain, and that the
 * context can still query afterwards.
 */
using System;
using System.Data.SqlClient;
using System.Linq;
using Xunit;
using static JalraTor.EntityFramework.Tests.StandIn;

namespace JalraTor.EntityFramework.Tests
{
    /// <summary>
    /// The EF6 model through the unchanged ConnectToSqlServer against the SQL Server stand-in
    /// (stubs/SqlServer/standin.sh starts it; STANDIN_DSN overrides where it listens).
    /// </summary>
    public class StandInTests
    {
        // Effort hooks into EF's configuration when it first loads, which must come before EF's first use here.
        static StandInTests() => System.Runtime.CompilerServices.RuntimeHelpers.RunClassConstructor(typeof(Effort.DbConnectionFactory).TypeHandle);

        [Fact]
        public void ConnectToSqlServer_inserts_reads_and_saves_an_external_sync_config_row()
        {
            // A fresh name per run keeps rows left by earlier runs from matching the lookups
            // below.
            string name = "standin-" + Guid.NewGuid().ToString("N");
            int id;
            using (var db = Entities.ConnectToSqlServer(Dsn))
            {
                var row = new external_sync_config { int_company = 7, int_resourcetype = 13, int_status = 1, str_name = name, time_created = new DateTime(2026, 1, 2, 3, 4, 5) };
                db.external_sync_config.Add(row);
                db.SaveChanges();
                // The database assigns id on SaveChanges, and the later contexts find the row by
                // it.
                id = row.id;
                Assert.True(id > 0);
            }
            using (var db = Entities.ConnectToSqlServer(Dsn))
            {
                var row = db.external_sync_config.First(x => x.id == id);
                Assert.Equal(name, row.str_name);
                Assert.Equal(new DateTime(2026, 1, 2, 3, 4, 5), row.time_created);
                row.str_parameter1 = "http://127.0.0.1/";
                db.SaveChanges();
            }
            using (var db = Entities.ConnectToSqlServer(Dsn))
            {
                // The generated name is lower case. Looking it up upper-cased finds the row only
                // when the server compares text without regard to case.
                Assert.Equal("http://127.0.0.1/", db.external_sync_config.Where(x => x.str_name == name.ToUpper()).Select(x => x.str_parameter1).Single());
                Assert.Equal(1, db.external_sync_config.Count(x => x.id == id));
            }
        }

        [Fact]
        public void An_error_of_the_server_surfaces_as_SqlException()
        {
            using (var db = Entities.ConnectToSqlServer(Dsn))
            {
                // The SqlException may arrive wrapped, so the chain of inner exceptions is walked
                // down to it.
                var ex = Assert.ThrowsAny<Exception>(() => db.Database.SqlQuery<int>("select id from no_such_table").ToList());
                while (!(ex is SqlException) && ex.InnerException != null) ex = ex.InnerException;
                Assert.IsType<SqlException>(ex);
                // The same context still runs a query after the error. Counting a missing id
                // returns one row holding 0.
                Assert.Equal(1, db.Database.SqlQuery<int>("select count(*) from external_sync_config where id = -1").Count());
            }
        }
    }
}
