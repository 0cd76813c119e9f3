using System;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.CompilerServices;
using MelroroLibrary.Enums;
using MelroroLibrary.Logging;

[assembly: InternalsVisibleTo("JalraTor.EntityFramework.Tests")]

namespace JalraTor.EntityFramework.Export
{
    /// <summary>
    /// Runs the export queue of one sync config: the pending external_sync rows of its company.
    /// </summary>
    public class ExportHandler
    {
        /// <summary>
        /// Picks the company's uncompleted external_sync rows of the given object types that are
        /// due, oldest first, with the retry schedule of the program's queue loops: 0 attempts run
        /// at once, 1 after 10 minutes, 2 after 2 hours, 3 after 20 hours, 4 or more never, and a
        /// row marked int_noretry only on its first attempt. Each row is stamped (time_executed,
        /// int_attempts + 1) before the handler runs as handler(dsn, syncConfig, externalSync).
        /// A handler that throws is logged and the next row runs.
        /// </summary>
        public static void CheckForSync(string dsn, external_sync_config syncConfig, List<ExternalSyncObjectType> objectTypes, Delegate handler)
        {
            using (var db = Entities.ConnectToSqlServer(dsn))
            {
                CheckForSync(db, dsn, syncConfig, objectTypes, handler);
            }
        }

        internal static void CheckForSync(Entities db, string dsn, external_sync_config syncConfig, List<ExternalSyncObjectType> objectTypes, Delegate handler)
        {
            var types = objectTypes.Select(x => (int?)(int)x).ToList();
            var now = DateTime.Now;
            var wait1 = now.AddSeconds(-600);
            var wait2 = now.AddSeconds(-7200);
            var wait3 = now.AddSeconds(-72000);

            var pending = db.external_sync
                .Where(x => x.time_completed == null && x.int_company == syncConfig.int_company && types.Contains(x.int_objecttype))
                .Where(x => (x.int_attempts ?? 0) == 0
                            || ((x.int_attempts ?? 0) == 1 && x.time_executed < wait1)
                            || ((x.int_attempts ?? 0) == 2 && x.time_executed < wait2)
                            || ((x.int_attempts ?? 0) == 3 && x.time_executed < wait3))
                .Where(x => (x.int_attempts ?? 0) == 0 || (x.int_noretry ?? 0) == 0)
                .OrderBy(x => x.id)
                .ToList();

            foreach (var externalSync in pending)
            {
                try
                {
                    externalSync.time_executed = DateTime.Now;
                    externalSync.int_attempts = (externalSync.int_attempts ?? 0) + 1;
                    db.SaveChanges();

                    handler.DynamicInvoke(dsn, syncConfig, externalSync);
                }
                catch (Exception ex)
                {
                    Log.Error(ex.InnerException ?? ex, "rekylservice");
                }
            }
        }
    }
}
