/*
 * Runs one import pass for a sync configuration. It fetches the latest invoices, raises an email
 * alarm for charges whose contract id matches no workorder, turns every charge into a manual
 * preinvoice line, and stores only the lines the Comparer finds new. It then calls the site's
 * manualline_priceupdate.asp page with the new row ids and the "system" salesman's quick-login
 * hash, and stamps the sync time. Any exception is logged and its message is saved on the config
 * row instead.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Net;
using Melroro.Also.ImportInvoices.Factories;
using Melroro.Also.ImportInvoices.Models.Also;
using Melroro.Also.ImportInvoices.Repositories;
using Melroro.Also.Interfaces;
using JalraTor.EntityFramework;
using MelroroLibrary.Extensions;
using MelroroLibrary.Logging;

namespace Melroro.Also.ImportInvoices
{
    public class Importer : ISync
    {
        private readonly string _dsn;
        private readonly int _syncConfigId;
        private readonly AlsoApi _api;
        private readonly MissingWorkorderAlarm _missingWorkorderAlarm;

        /// <summary>
        /// str_parameter1 to str_parameter3 are passed as the API base URL, username and password.
        /// str_parameter4 is split on ';' into alarm receivers.
        /// </summary>
        public Importer(string dsn, external_sync_config syncConfig)
        {
            _dsn = dsn;
            _syncConfigId = syncConfig.id;
            _api = new AlsoApi(syncConfig.str_parameter1, syncConfig.str_parameter2, syncConfig.str_parameter3);
            _missingWorkorderAlarm = new MissingWorkorderAlarm(syncConfig.str_parameter4.Split(';'));
        }

        public void Run()
        {
            // This one context is shared by every repository, the alarm and the config update, so
            // all writes in the run go through it.
            using (var db = Entities.ConnectToSqlServer(_dsn))
            {
                try
                {
                    var latestInvoices = _api.GetLatestInvoices();
                    var workorderRepository = new WorkorderRepository(db);
                    var preInvoiceManualLineRepository = new PreInvoiceManualLineRepository(db);
                    var unitRepository = new UnitRepository(db);
                    var articleRepository = new ArticleRepository(db);

                    // A missing settings row falls back to 0 for the article type and the article
                    // category.
                    var defaultArticleType = db.meta_setting.FirstOrDefault(x => x.str_property == "default_article_type")?.str_value.ToInt() ?? 0;
                    var defaultArticleCategory = db.meta_setting.FirstOrDefault(x => x.str_property == "default_article_category")?.str_value.ToInt() ?? 0;

                    var units = unitRepository.ListAll().ToList();
                    var worklorders = workorderRepository.ListAll().ToList();

                    // Validation only raises the alarm. The invalid charges still become lines,
                    // and the Comparer later logs and skips them.
                    var invalidWorkorders = new WorkorderValidator(worklorders).Validate(latestInvoices);
                    if (invalidWorkorders.Any())
                    {
                        _missingWorkorderAlarm.CreateEmailWithErrors(invalidWorkorders, db);
                    }

                    var articleFactory = new ArticleFactory(articleRepository, unitRepository, units, defaultArticleType, defaultArticleCategory);
                    var preinvoiceLineManualFactory = new PreinvoiceLineManualFactory(articleRepository, articleFactory, unitRepository, units);
                    // The comparer gets the stored rows as they were before this run adds any.
                    var comparer = new Comparer(preInvoiceManualLineRepository.ListAll().ToList(), worklorders);

                    // The id of the salesman named "system" is stamped on new rows, and its hash
                    // authenticates the price update call.
                    var salesman = db.salesman.FirstOrDefault(x => x.str_username == "system");

                    var lineList = new List<Models.Melroro.PreinvoiceLineManual>();
                    var chargeList = new List<Charge>();

                    latestInvoices.ToList().ForEach(customer => { chargeList.AddRange(customer.Charges); });

                    chargeList.ForEach(charge =>
                    {
                        lineList.Add(preinvoiceLineManualFactory.Create(charge));
                    });

                    var diff = comparer.Compare(lineList.ToArray());

                    // When there is nothing new, the method returns here and time_sync is left
                    // unchanged.
                    if (!diff.Any())
                    {
                        return;
                    }

                    var mapper = new Mapper();
                    var preinvoiceLineIds = new List<int>();

                    foreach (var mapThis in diff)
                    {
                        var mappedPreinvoiceLineManual = mapper.Map(mapThis, salesman);
                        preInvoiceManualLineRepository.Add(mappedPreinvoiceLineManual);
                        // The ids are sent to the price update page as a comma-separated list, for
                        // example "12,13,14".
                        preinvoiceLineIds.Add(mappedPreinvoiceLineManual.id);
                    }

                    var baseUrl = db.meta_setting.FirstOrDefault(x => x.str_property == "system_base_full_url")?.str_value;

                    if (string.IsNullOrEmpty(baseUrl))
                    {
                        throw new Exception("system_base_full_url is not set, cont update prices");
                    }

                    // A trailing slash is added so the page name can be appended directly: "app"
                    // becomes "app/manualline_priceupdate.asp".
                    if (!baseUrl.EndsWith("/"))
                    {
                        baseUrl += "/";
                    }

                    var priceUpdateWebClient = new WebClient();
                    priceUpdateWebClient.QueryString.Add("hash", salesman.str_quicklogin_hash);
                    priceUpdateWebClient.QueryString.Add("id", string.Join(",", preinvoiceLineIds.ToArray()));
                    // DownloadString issues a GET request. An error response raises WebException,
                    // which the catch below records, so time_sync is not set.
                    priceUpdateWebClient.DownloadString(string.Format("{0}manualline_priceupdate.asp", baseUrl));

                    // time_sync is stamped only when new lines were stored and the price update
                    // call returned. The success path does not clear str_syncerror.
                    var syncConfig = db.external_sync_config.FirstOrDefault(x => x.id == _syncConfigId);
                    syncConfig.time_sync = DateTime.Now;
                    db.Entry(syncConfig).State = System.Data.Entity.EntityState.Modified;
                    db.SaveChanges();
                    return;
                }
                catch (Exception e)
                {
                    Log.Error(e, "rekylservice", true, true);
                    // Entities that failed to save are detached, so the next SaveChanges stores only the error.
                    db.DiscardPendingChanges();
                    // On failure only str_syncerror is written. time_sync keeps its previous
                    // value.
                    var syncConfig = db.external_sync_config.FirstOrDefault(x => x.id == _syncConfigId);
                    syncConfig.str_syncerror = e.Message;
                    db.Entry(syncConfig).State = System.Data.Entity.EntityState.Modified;
                    db.SaveChanges();
                }
            }
        }
    }
}
