/*
 * Fills in missing preinvoice document numbers from rows of an external view and queues a
 * write-back record for each work order on an updated preinvoice. Run reads the view named by the
 * config's fifth string parameter and keeps rows whose Description starts with "Melroro:". It
 * pairs each preinvoice that has no document number with a row through that prefix plus the
 * preinvoice id. Errors are logged and their message is stored on the config row.
 */
using Newtonsoft.Json;
using JalraTor.EntityFramework;
using Melroro.Tools.Pdf;
using MelroroLibrary;
using MelroroLibrary.Logging;
using MelroroLibrary.Serialization;
using System;
using System.Collections.Generic;
using System.Data.Entity;
using System.Linq;
using System.Text;
using System.Xml.Linq;
using System.Xml.Serialization;

namespace GalleVik.Import
{
    public class SyncId
    {
        public static void Run(string dsn, external_sync_config syncConfig)
        {
            using (var datacontext = Entities.ConnectToSqlServer(dsn))
            {
                try
                {
                    var views = IntegrationHelper.Instance(syncConfig).GetViewDataAsXML(syncConfig.str_parameter5).Root.Elements("AgressoQE").ToList();
                    List<Models.SyncId> data = XSerialization.Deserialize<Models.SyncId>(views);
                    bool saved = false;

                    // This prefix test ignores case, but the lookup below compares exactly, so
                    // preinvoice 12 pairs only with "Melroro:12".
                    data = data.Where(x => x.Description != null && x.Description.StartsWith("Melroro:", StringComparison.OrdinalIgnoreCase)).ToList();
                    // This is null when no salesman has the username "system", and queued rows
                    // then carry no salesman.
                    int? userId = datacontext.salesman.FirstOrDefault(x => x.str_username == "system")?.id;
                    // The query is turned into a list first, so the saves inside the loop do not
                    // change the set being walked.
                    foreach (preinvoice invoice in datacontext.preinvoice.Where(x => x.int_documentno == 0 || x.int_documentno == null).ToList())
                    {
                        var dataItem = data.FirstOrDefault(x => x.Description == "Melroro:" + invoice.id);
                        int invoiceNo;
                        // A row whose Ext_inv_ref is not an integer is skipped, and the preinvoice
                        // stays unnumbered.
                        if (dataItem != null && Int32.TryParse(dataItem.Ext_inv_ref, out invoiceNo))
                        {
                            invoice.int_documentno = invoiceNo;
                            invoice.time_modified = DateTime.Now;
                            datacontext.Entry(invoice).State = EntityState.Modified;
                            // Each preinvoice is saved on its own, so those done before an
                            // exception stay stored.
                            datacontext.SaveChanges();

                            foreach (workorderview order in datacontext.workorderview.Where(x => x.int_preinvoice == invoice.id).ToList())
                            {
                                StringBuilder xml = new StringBuilder();
                                foreach (XElement element in XSerialization.Serialize(order).Root.Elements().ToList())
                                {
                                    // This strips the nil markers that serialization puts on null
                                    // fields.
                                    string text = element.ToString().Replace(" xsi:nil=\"true\" xmlns:xsi=\"http://www.w3.org/2001/XMLSchema-instance\" ", string.Empty);
                                    // A self-closing element becomes an open and close pair, e.g.
                                    // "<name/>" (length 7) gives "<name" + "></" + "name" + ">".
                                    if (text.EndsWith("/>"))
                                        text = text.Substring(0, text.Length - 2) + "></" + text.Substring(1, text.Length - 3) + ">";

                                    xml.AppendLine(text);
                                }

                                external_sync writeBackData = new external_sync
                                {
                                    int_company = order.int_company,
                                    int_objecttype = 7,//workorder
                                    int_task = 1, //write back
                                    str_data = xml.ToString(),
                                    time_created = DateTime.Now,
                                    str_updateid = null,
                                    int_salesman = userId,
                                    int_writebackid = order.id.ToString(),
                                    int_noretry = 0,
                                    int_attempts = 0
                                };

                                datacontext.Entry(writeBackData).State = EntityState.Added;
                                datacontext.SaveChanges();

                            }

                            saved = true;
                        }
                    }

                    // The sync time moves only when at least one preinvoice got a number.
                    if (saved)
                    {
                        datacontext.external_sync_config.FirstOrDefault(x => x.id == syncConfig.id).time_sync = DateTime.Now;
                        datacontext.SaveChanges();
                    }
                }
                catch (Exception e)
                {
                    Log.Error(e, "rekylservice", true, true);
                    // A fresh context keeps changes still pending in the first one out of this
                    // save.
                    using (var errorDb = Entities.ConnectToSqlServer(dsn))
                    {
                        errorDb.external_sync_config.FirstOrDefault(x => x.id == syncConfig.id).str_syncerror = e.Message;
                        errorDb.SaveChanges();
                    }
                }
            }
        }
    }
}
