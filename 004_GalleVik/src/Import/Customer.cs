/*
 * Imports customer rows for one company into imported_customer. It uses the same recreate, fetch,
 * date filter, compare and capped-save steps as the other importers, plus extra rules for each
 * customer. New customers get creation and modification times and the default price list from
 * meta_setting. A new customer is skipped with a log entry when its first invoice address is 50
 * characters or longer. Here addedOk is set only when at least one new or changed customer is
 * handled, so a run that fetches rows but finds nothing to add or change leaves time_sync
 * unchanged.
 */
using JalraTor.EntityFramework;
using JalraTor.EntityFramework.Common;
using JalraTor.EntityFramework.Comparing;
using JalraTor.EntityFramework.Mapping;
using MelroroLibrary.Logging;
using MelroroLibrary.Serialization;
using GalleVik.Import.Models;
using Status = Melroro.Enums.ExternalSync.Status;
using System;
using System.Collections.Generic;
using System.Linq;

namespace GalleVik.Import
{
    public class Customer
    {
        public static void Run(string dsn, external_sync_config syncConfig)
        {
            using (Entities db = Entities.ConnectToSqlServer(dsn))
            {
                try
                {
                    // Clearing time_sync on the passed config as well makes dtmFetchFrom
                    // DateTime.MinValue for this same run, so all fetched customers are
                    // considered.
                    if (syncConfig.int_status == (int)Status.Recreate)
                    {
                        db.imported_customer.RemoveRange(db.imported_customer.Where(x => x.int_company == syncConfig.int_company));
                        db.external_sync_config.FirstOrDefault(x => x.id == syncConfig.id).time_sync = null;
                        db.SaveChanges();
                        syncConfig.time_sync = null;
                    }

                    DateTime dtmFetchFrom = (syncConfig.time_sync == null) ? DateTime.MinValue : syncConfig.time_sync.Value;
                    DateTime dtmRunStart = DateTime.Now;

                    bool done = false;
                    bool addedOk = false;

                    List<Models.Customer> agressoCustomerList = XSerialization.Deserialize<Models.Customer>(IntegrationHelper.Instance(syncConfig).GetViewDataAsXML(syncConfig.str_parameter5).Root.Elements("AgressoQE").ToList());
                    // Rows whose Last_update is earlier than the last sync start are dropped. An
                    // empty result skips all writes, and with addedOk still false the sync time is
                    // not advanced.
                    agressoCustomerList = agressoCustomerList.Where(x => Convert.ToDateTime(x.Last_update) >= dtmFetchFrom).ToList();

                    if (agressoCustomerList.Any())
                    {
                        // Settings are read once per run and then searched for each new customer,
                        // with String.Empty passed as the fallback price list.
                        List<meta_setting> settings = db.meta_setting.ToList();
                        List<imported_customer> ourCustomerList = db.imported_customer.Where(x => x.int_company == syncConfig.int_company).ToList();

                        CompareResult<imported_customer, Models.Customer> resultCustomers = Comparer.CompareList(ourCustomerList, agressoCustomerList);

                        done = resultCustomers.Added.Count < 100;
                        foreach (var customer in resultCustomers.Added.Take(100))
                        {
                            imported_customer importedCustomer = new imported_customer().MapToDbObject(customer);
                            importedCustomer.int_company = syncConfig.int_company;
                            importedCustomer.time_created = DateTime.Now;
                            importedCustomer.time_modified = DateTime.Now;
                            importedCustomer.str_pricelist = MetaSetting.GetSetting(settings, "customer_default_pricelist", String.Empty);

                            // Length throws when the address is null, which ends the run in the
                            // catch block with nothing saved. A skipped customer still counts
                            // toward the batch of 100 and still sets addedOk.
                            if (importedCustomer.str_invoice_address1.Length < 50)
                            {
                                db.imported_customer.Add(importedCustomer);
                            }
                            else
                            {
                                Log.Write("Adressen är för lång: " + importedCustomer.str_invoice_address1, "rekylservice", true, true);
                            }

                            addedOk = true;
                        }

                        // Both counts must be under 100. For example, 40 new and 100 changed
                        // customers leaves done false, so the sync time is not advanced.
                        done = done && resultCustomers.Changes.Count < 100;
                        foreach (var change in resultCustomers.Changes.Take(100))
                        {
                            change.DbObject.MapToDbObject(change.Model);
                            change.DbObject.time_modified = DateTime.Now;
                            addedOk = true;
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
                    agressoCustomerList = null;
                    GC.Collect();
                }
                catch (Exception ex)
                {
                    // A fresh context is used to record ex.Message, so pending additions and
                    // changes in db are never saved.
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
