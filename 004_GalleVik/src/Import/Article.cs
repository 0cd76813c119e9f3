/*
 * Imports article rows for one company from an external view into imported_article, saving at most
 * 100 new and 100 changed rows per run. Run can first wipe the company's rows, then fetches the
 * view as XML and keeps rows updated since the stored sync time. It compares those rows with the
 * saved ones and writes additions and changes in one SaveChanges call. The sync time moves forward
 * only when rows were fetched and both batches fitted under the cap. Exceptions are stored on the
 * config row rather than thrown.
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
    class Article
    {
        public static void Run(string dsn, external_sync_config syncConfig)
        {
            using (Entities db = Entities.ConnectToSqlServer(dsn))
            {
                try
                {
                    // On a recreate request the company's rows are deleted and time_sync is
                    // cleared in the database and on the passed config, so dtmFetchFrom becomes
                    // DateTime.MinValue and every fetched row passes the filter.
                    if (syncConfig.int_status == (int)Status.Recreate)
                    {
                        db.imported_article.RemoveRange(db.imported_article.Where(x => x.int_company == syncConfig.int_company));
                        db.external_sync_config.FirstOrDefault(x => x.id == syncConfig.id).time_sync = null;
                        db.SaveChanges();
                        syncConfig.time_sync = null;
                    }

                    DateTime dtmFetchFrom = (syncConfig.time_sync == null) ? DateTime.MinValue : syncConfig.time_sync.Value;
                    DateTime dtmRunStart = DateTime.Now;

                    bool done = false;
                    bool addedOk = false;

                    // str_parameter5 selects the view. Each row element under the XML root is
                    // deserialized, and rows whose Last_update is earlier than dtmFetchFrom are
                    // dropped.
                    List<Models.Article> agressoArticleList = XSerialization.Deserialize<Models.Article>(IntegrationHelper.Instance(syncConfig).GetViewDataAsXML(syncConfig.str_parameter5).Root.Elements("AgressoQE").ToList()).Where(x => Convert.ToDateTime(x.Last_update) >= dtmFetchFrom).ToList();
                    if (agressoArticleList.Any())
                    {
                        List<imported_article> ourArticleList = db.imported_article.Where(x => x.int_company == syncConfig.int_company).ToList();

                        CompareResult<imported_article, Models.Article> resultArticles = Comparer.CompareList(ourArticleList, agressoArticleList);

                        addedOk = true;
                        // Example: with 250 new rows, done is false and only the first 100 are
                        // added, so time_sync stays put and the next run fetches from the same
                        // point. Exactly 100 also leaves done false.
                        done = resultArticles.Added.Count < 100;
                        foreach (var article in resultArticles.Added.Take(100))
                        {
                            imported_article importedArticle = new imported_article().MapToDbObject(article);
                            importedArticle.int_company = syncConfig.int_company;
                            db.imported_article.Add(importedArticle);
                        }

                        done = done && resultArticles.Changes.Count < 100;
                        foreach (var change in resultArticles.Changes.Take(100))
                        {
                            // Changes are applied to tracked entities, so the single SaveChanges
                            // below writes them together with the additions.
                            change.DbObject.MapToDbObject(change.Model);
                        }
                        db.SaveChanges();
                    }

                    // Update the sync time if we are 100% OK..
                    if (addedOk && done)
                    {
                        db.external_sync_config.FirstOrDefault(x => x.id == syncConfig.id).time_sync = dtmRunStart;
                        db.SaveChanges();
                    }

                    // Null for GC
                    agressoArticleList = null;
                    GC.Collect();
                }
                catch (Exception ex)
                {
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
