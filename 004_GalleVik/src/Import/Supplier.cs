/*
 * Incrementally imports suppliers into the company's imported_supplier rows. Only rows whose
 * Last_update is at or after the last sync are compared with the stored suppliers. Each run adds
 * at most 100 new suppliers and updates at most 100 changed ones. time_sync advances to the run's
 * start time only when both batches fit within the limit, so an unfinished import resumes from the
 * same point on the next run. The Recreate status first deletes the company's suppliers and clears
 * time_sync.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using GalleVik.Import.Models;
using JalraTor.EntityFramework;
using JalraTor.EntityFramework.Mapping;
using JalraTor.EntityFramework.Common;
using MelroroLibrary;
using MelroroLibrary.Logging;
using JalraTor.EntityFramework.Comparing;
using MelroroLibrary.Serialization;
using Status = Melroro.Enums.ExternalSync.Status;

namespace GalleVik.Import
{
    public class Supplier
    {
        public static void Run(string dsn, external_sync_config syncConfig)
        {
            using (var db = Entities.ConnectToSqlServer(dsn))
            {
                try
                {
                    // The in-memory syncConfig is reset as well, so dtmFetchFrom below becomes
                    // DateTime.MinValue and every row is fetched.
                    if (syncConfig.int_status == (int)Status.Recreate)
                    {
                        //Remove supplier
                        db.imported_supplier.RemoveRange(db.imported_supplier.Where((x) => x.int_company == syncConfig.int_company));
                        db.external_sync_config.FirstOrDefault((x) => x.id == syncConfig.id).time_sync = null;
                        db.SaveChanges();
                        syncConfig.time_sync = null;
                    }
                    DateTime dtmFetchFrom = syncConfig.time_sync.HasValue ? syncConfig.time_sync.Value : DateTime.MinValue;
                    // Taken before the fetch, so rows updated while the run is in progress fall
                    // inside the next run's window.
                    DateTime dtmRunStart = DateTime.Now;

                    bool hasChanges = false;
                    bool fetchIsComplete = false;
                    // Last_update is parsed with Convert.ToDateTime under the current culture; a
                    // value that cannot be parsed throws and ends the run through the catch.
                    var items = IntegrationHelper.Instance(syncConfig).GetViewDataAsXML(syncConfig.str_parameter5).Root.Elements("AgressoQE").ToList().Deserialize<Models.Supplier>().Where(x => Convert.ToDateTime(x.Last_update) >= dtmFetchFrom).ToList();
                    if(items.Any())
                    {
                        var dbList = db.imported_supplier.Where(x=>x.int_company==syncConfig.int_company).ToList();
                        var changeResult = Comparer.CompareList(dbList, items);

                        hasChanges = true;
                        // For example, 250 new suppliers give 100 now with fetchIsComplete false.
                        // The next run reads the same window, finds 150 still new, adds 100, and
                        // the run after that adds the last 50 and marks the fetch complete.
                        fetchIsComplete = changeResult.Added.Count < 100;
                        foreach (var add in changeResult.Added.Take(100))
                        {
                            var supplier = Mapping.MapToDbObject(new imported_supplier(), add);
                            supplier.int_company = syncConfig.int_company;
                            supplier.time_created = DateTime.Now;
                            supplier.time_modified = DateTime.Now;
                            // Suppliers whose address, name or email exceeds 35, 50 or 70
                            // characters are logged and skipped. They still use up places in the
                            // 100-item batch and appear as Added again on later runs.
                            if(supplier.str_mailing_address.Length>35)
                            {
                                Log.Write("Adressen är för lång: " + supplier.str_mailing_address, "rekylservice", true, true);
                                continue;
                            }
                            if (supplier.str_name.Length > 50)
                            {
                                Log.Write("Namnet är för lång: " + supplier.str_name, "rekylservice", true, true);
                                continue;
                            }
                            if (supplier.str_email.Length > 70)
                            {
                                Log.Write("E-posten är för lång: " + supplier.str_email, "rekylservice", true, true);
                                continue;
                            }
                            db.imported_supplier.Add(supplier);
                        }
                        fetchIsComplete = fetchIsComplete && changeResult.Changes.Count < 100;
                        foreach (var chagnge in changeResult.Changes.Take(100))
                        {
                            Mapping.MapToDbObject(chagnge.DbObject, chagnge.Model);
                            chagnge.DbObject.time_modified = DateTime.Now;
                        }
                        // One save writes both the inserts and the updates for this run.
                        db.SaveChanges();
                    }

                    // hasChanges is set whenever any row fell inside the window, even if none
                    // differed, so such a run still moves time_sync forward.
                    if (hasChanges && fetchIsComplete)
                    {
                        db.external_sync_config.FirstOrDefault((x) => x.id == syncConfig.id).time_sync = dtmRunStart;
                        db.SaveChanges();
                    }
                    items = null;

                    GC.Collect();
                }
                catch (Exception ex)
                {
                    using (var errorDb = Entities.ConnectToSqlServer(dsn))
                    {
                        errorDb.external_sync_config.FirstOrDefault((x) => x.id == syncConfig.id).str_syncerror = ex.Message;
                        errorDb.SaveChanges();
                    }
                }
            }
        }
    }
}
