/*
 * Imports price rows for one company into imported_price. A run can wipe the company's prices on a
 * recreate request, then fetches the view named by str_parameter5 and keeps rows updated since
 * time_sync. It compares those rows with the stored prices and saves at most 100 new and 100
 * changed rows in one SaveChanges call. Every new price gets the customer_default_pricelist
 * setting, with String.Empty passed as the fallback. time_sync moves to the run start only when
 * rows were fetched and both batches stayed under 100.
 */
using JalraTor.EntityFramework;
using JalraTor.EntityFramework.Comparing;
using JalraTor.EntityFramework.Mapping;
using MelroroLibrary.Logging;
using MelroroLibrary.Serialization;
using GalleVik.Import.Models;
using Status = Melroro.Enums.ExternalSync.Status;
using System;
using System.Collections.Generic;
using System.Linq;
using Common = JalraTor.EntityFramework.Common;

namespace GalleVik.Import
{
    class Price
    {
        public static void Run(string dsn, external_sync_config syncConfig)
        {
            using (Entities db = Entities.ConnectToSqlServer(dsn))
            {
                try
                {
                    // The deletion and the cleared time_sync are saved before the fetch, and the
                    // in-memory config is cleared too so the filter below lets every row through.
                    if (syncConfig.int_status == (int)Status.Recreate)
                    {
                        db.imported_price.RemoveRange(db.imported_price.Where(x => x.int_company == syncConfig.int_company));
                        db.external_sync_config.FirstOrDefault(x => x.id == syncConfig.id).time_sync = null;
                        db.SaveChanges();
                        syncConfig.time_sync = null;
                    }

                    DateTime dtmFetchFrom = (syncConfig.time_sync == null) ? DateTime.MinValue : syncConfig.time_sync.Value;
                    DateTime dtmRunStart = DateTime.Now;

                    bool done = false;
                    bool addedOk = false;

                    // Only row elements directly under the XML root are read. A Last_update value
                    // that Convert.ToDateTime cannot parse throws and ends the run in the catch
                    // block.
                    List<Models.Price> agressoPriceList = XSerialization.Deserialize<Models.Price>(IntegrationHelper.Instance(syncConfig).GetViewDataAsXML(syncConfig.str_parameter5).Root.Elements("AgressoQE").ToList()).Where(x => Convert.ToDateTime(x.Last_update) >= dtmFetchFrom).ToList();
                    if (agressoPriceList.Any())
                    {
                        List<imported_price> ourPriceList = db.imported_price.Where(x => x.int_company == syncConfig.int_company).ToList();
                        // Settings are only loaded when there is something to import and are
                        // shared by every new price in the batch.
                        List<meta_setting> settings = db.meta_setting.ToList();

                        CompareResult<imported_price, Models.Price> resultPrices = Comparer.CompareList(ourPriceList, agressoPriceList);

                        // Set as soon as any row survives the date filter, even if the comparison
                        // finds no additions or changes.
                        addedOk = true;
                        // Example: 99 new prices gives done true, while 100 or more gives false,
                        // and only the first 100 are added.
                        done = resultPrices.Added.Count < 100;
                        foreach (var price in resultPrices.Added.Take(100))
                        {
                            imported_price importedPrice = new imported_price().MapToDbObject(price);
                            importedPrice.int_company = syncConfig.int_company;
                            importedPrice.str_pricelist = JalraTor.EntityFramework.Common.MetaSetting.GetSetting(settings, "customer_default_pricelist", String.Empty);

                            db.imported_price.Add(importedPrice);
                        }

                        done = done && resultPrices.Changes.Count < 100;
                        foreach (var change in resultPrices.Changes.Take(100))
                        {
                            // Changed rows are updated in place and keep their existing
                            // str_pricelist, because only new prices are given the default.
                            change.DbObject.MapToDbObject(change.Model);
                        }
                        db.SaveChanges();
                    }

                    // Update the sync time if we are 100% OK..
                    if (addedOk && done)
                    {
                        // The time is taken before the fetch, so a record updated in the ERP during
                        // the run is fetched again next time.
                        db.external_sync_config.FirstOrDefault(x => x.id == syncConfig.id).time_sync = dtmRunStart;
                        db.SaveChanges();
                    }

                    // Null for GC
                    agressoPriceList = null;
                    GC.Collect();
                }
                catch (Exception ex)
                {
                    // Only the message is stored. A separate context is used, so changes not yet
                    // saved are dropped.
                    using (Entities errorDb = Entities.ConnectToSqlServer(dsn))
                    {
                        errorDb.external_sync_config.FirstOrDefault(x => x.id == syncConfig.id).str_syncerror = ex.Message;
                        errorDb.SaveChanges();
                    }
                    return;
                }
            }
        }
    }
}
