/*
 * Imports the remote product list into imported_article rows for one company and records the
 * outcome on that company's external_sync_config row. Run may first wipe the company's rows, then
 * fetches only active products through IntegrationHelper and compares them with the stored rows.
 * It inserts new rows and updates changed ones, each capped at GlobalSettings.BATCH per call.
 * time_sync is stamped only when something changed and both counts stayed under the cap; an
 * exception instead discards the pending work and stores its message in str_syncerror.
 */
using System;
using System.Collections.Generic;
using System.Linq;

using JalraTor.EntityFramework;
using JalraTor.EntityFramework.Comparing;
using JalraTor.EntityFramework.Mapping;

using CalraTo.Models;

using MelroroLibrary.Logging;

namespace CalraTo.Import
{
    public class Article
    {
        public static void Run(String dsn, external_sync_config syncConfig)
        {
            using (Entities db = Entities.ConnectToSqlServer(dsn))
            {
                try
                {
                    // An Idle status means a fresh start: every stored article for the company is
                    // deleted and time_sync is cleared. This is saved before the fetch so the
                    // comparison below reads no old rows, and the in-memory config is cleared to
                    // match.
                    if (syncConfig.int_status == (int)ConfigStatusType.Idle)
                    {
                        db.imported_article.RemoveRange(db.imported_article.Where(x => x.int_company == syncConfig.int_company));
                        db.external_sync_config.FirstOrDefault(x => x.id == syncConfig.id).time_sync = null;
                        db.SaveChanges();

                        syncConfig.time_sync = null;
                    }
                    
                    var complete = false;
                    var active = false;

                    var parameters = new System.Collections.Specialized.NameValueCollection();
                    parameters.Add("active", "1");
                    var upsalesProducts = IntegrationHelper.Instance(syncConfig).GetJson<CalraTo.Models.Response.Product.ProductList>(CalraTo.IntegrationHelper.API_PRODUCT, parameters).data;

                    if (upsalesProducts.Any())
                    {
                        // The comparison reads only this company's rows. Each Added item becomes a
                        // new row below, and each Changes item carries the stored row (DbObject)
                        // and the incoming product (Model) that is copied onto it.
                        CompareResult<imported_article, CalraTo.Models.Product> cr = Comparer.CompareList<imported_article, CalraTo.Models.Product>(db.imported_article.Where(x => x.int_company == syncConfig.int_company).ToList(), upsalesProducts);
                        complete = cr.Added.Any() || cr.Changes.Any();
                        // active stays true only if both lists are under the cap. Example with
                        // BATCH 100: 250 added and 3 changed gives active false, so 100 rows are
                        // inserted, 3 are updated, and time_sync is left unset. 40 added and 0
                        // changed makes complete and active both true.
                        active = cr.Added.Count < GlobalSettings.BATCH;

                        foreach (var product in cr.Added.Take(GlobalSettings.BATCH))
                        {
                            var importArticle = Mapping.MapToDbObject(new imported_article(), product);
                            // Each new row is tagged with the company so the company filter above
                            // finds it on the next run.
                            importArticle.int_company = syncConfig.int_company;


                            db.imported_article.Add(importArticle);
                        }

                        active = active && cr.Changes.Count < GlobalSettings.BATCH;

                        foreach (var comparedProduct in cr.Changes.Take(GlobalSettings.BATCH))
                        {
                            // The stored rows were loaded through the context and are tracked, so
                            // copying values onto them in place lets the SaveChanges below write
                            // the updates.
                            Mapping.MapToDbObject(comparedProduct.DbObject, comparedProduct.Model);
                        }

                        db.SaveChanges();
                    }

                    // When nothing was added or changed, complete is false and time_sync keeps its
                    // earlier value.
                    if(complete && active)
                    {
                        db.external_sync_config.FirstOrDefault(x => x.id == syncConfig.id).time_sync = DateTime.Now;
                        db.SaveChanges();
                    }
                }
                catch (Exception e)
                {
                    db.DiscardPendingChanges();
                    // The exception's message goes to str_syncerror; time_sync is not touched on
                    // this path.
                    db.external_sync_config.FirstOrDefault(x => x.id == syncConfig.id).str_syncerror = e.Message;
                    db.SaveChanges();
                }
            }
        }
    }
}
