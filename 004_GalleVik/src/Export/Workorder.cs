/*
 * Exports one work order from an external sync record as a tab-separated text file with a header
 * line and a single data line. Run parses the record's XML fragment, looks up the customer and the
 * manager, and derives the period and status columns from the work order's dates and status code.
 * It writes the file in Windows-1252 to a configured folder and copies the same text into the sync
 * record's debug data. Success stamps completion on the sync record and sync time on the config;
 * an exception stores its message on both instead.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text;
using System.Xml.Linq;
using JalraTor.EntityFramework;
using JalraTor.EntityFramework.Export.Models.Workorder;
using MelroroEnums;
using MelroroLibrary.Extensions;
using MelroroLibrary.Logging;
using MelroroLibrary.Serialization;
using MelroroEnums.Syncing;

namespace GalleVik.Export
{
    public class Workorder {
        /// <summary>
        /// Exports one work order. externalSync supplies the XML in str_data and the id for the
        /// write-back; syncConfig supplies the folder, prefix, statuses and end date.
        /// </summary>
        public static void Run(string dsn, external_sync_config syncConfig, external_sync externalSync) {
            using (var melroro = Entities.ConnectToSqlServer(dsn)) {
                try {
                    // Wraps the fragment in a single root so XDocument.Parse accepts it before
                    // deserializing.
                    var xml = XDocument.Parse($"<Workorder>{externalSync.str_data}</Workorder>");
                    var workorder = XSerialization.Deserialize<JalraTor.EntityFramework.Export.Models.Workorder.Workorder>(xml.Root);
                    
                    //Syncconfig parameters
                    var MonthDateFormat = "yyyy-MM-dd HH:mm:ss.FFF";
                    var DateFormat = "yyyyMM";
                    var Delimiter = "\t";
                    var Client = syncConfig.str_parameter1;
                    // The empty value used as period_from when the work order has no creation
                    // time.
                    var CloseSiteOrder = string.Empty;
                    // For an open work order, period_to is taken verbatim from str_parameter5.
                    var StopDateFormat = syncConfig.str_parameter5;
                    var DefaultStatusClosed = syncConfig.str_parameter3;
                    var DefaultStatus = syncConfig.str_parameter2;
                    var ReceivingFolder = syncConfig.str_parameter4;
                    var FilenamePrefix = syncConfig.str_parameter6;
                    var FileExtension = ".txt";
                    //End syncconfig parameters
                    var customer = melroro.imported_customer.FirstOrDefault(x => x.str_no == workorder.Str_no);
                    var managerId = workorder.Int_manager.ToInt();
                    // Falls back to str_parameter3 when no salesman matches the manager id or that
                    // salesman has no username.
                    var salesman = melroro.salesman.FirstOrDefault(x => x.id == managerId)?.str_username ?? DefaultStatusClosed;
                    var rowList = new List<List<string>>();
                    //Rubriker
                    rowList.Add(new List<string>() { "client", "description", "dim_value", "last_update", "period_from", "period_to", "status", "user_id", "dim1", "dim2", "dim5", "dim6", "dim7", "customer_number" });
                    // Status codes as strings, because Int_status is compared as text.
                    var stateIntClose = new[] { Convert.ToString((int)Activity.Trade.Arbetsorder), Convert.ToString((int)Activity.Trade.Avslutad) };
                    // period_from is the creation month minus one: created in month 3 gives month
                    // 2, and created in month 1 gives month 12 of the previous year. A closed
                    // order gets the current month as period_to. Either code in stateIntClose sets
                    // status "C", and any other code takes str_parameter2.
                    var row = new List<string>() {
                        Client, workorder.Str_workingsite, workorder.Id, DateTime.Parse(workorder.Time_modified).ToString(MonthDateFormat),
                        string.IsNullOrEmpty(workorder.Time_created) ? CloseSiteOrder : DateTime.Parse(workorder.Time_created).AddMonths(-1).ToString(DateFormat), //from date -1mo
                        workorder.Int_status == Convert.ToString((int)Activity.Trade.Avslutad) ? DateTime.Now.ToString(DateFormat) : StopDateFormat, //If arbetsorder is closed, set enddate to current month to close the arbetsplats in agresso
                        stateIntClose.Contains(workorder.Int_status) ? "C" : DefaultStatus,
                        salesman,
                        workorder.Int_custom5, 
                        workorder.Int_custom2, 
                        workorder.Int_custom3, 
                        customer?.str_customer_category ?? string.Empty,
                        workorder.Str_project,
                        workorder.Str_no //customer number
                    };
                    rowList.Add(row);
                    //Recieving folder
                    if (!Path.IsPathRooted(ReceivingFolder))
                        ReceivingFolder = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, ReceivingFolder);
                    if (!Directory.Exists(ReceivingFolder))
                        Directory.CreateDirectory(ReceivingFolder);
                    // The file is named from the prefix, an underscore and the work order id, and
                    // UniqueFilename is applied to it before writing.
                    var workorderFile = Path.Combine(ReceivingFolder, $"{FilenamePrefix}_{workorder.Id}{FileExtension}");
                    File.WriteAllLines(workorderFile.UniqueFilename(), rowList.Select(x => string.Join(Delimiter, x.ToArray())), Encoding.GetEncoding(1252) /*Windows-1252 / W. Europe / ANSI is 1252, not 28591*/);
                    // workorderFile is already rooted, so Path.Combine returns it unchanged and
                    // the log shows that path.
                    Log.Write($"Exportera arbetsorder: {Path.GetFullPath(Path.Combine(ReceivingFolder, workorderFile))}", "rekylservice", true, true);
                    //Exportproject
                    var exportProject = melroro.external_sync.FirstOrDefault(x => x.id == externalSync.id);
                    exportProject.time_completed = DateTime.Now;
                    // The debug data holds the same lines as the file, joined with the platform
                    // newline.
                    exportProject.str_debugdata = string.Join(Environment.NewLine, rowList.Select(x => string.Join(Delimiter, x.ToArray())).ToArray());
                    melroro.SaveChanges();
                    //Syncconfig
                    var expConfig = melroro.external_sync_config.FirstOrDefault(x => x.id == syncConfig.id);
                    expConfig.time_sync = DateTime.Now;
                    melroro.SaveChanges();
                } catch (Exception ex) {
                    //Syncconfig
                    var expConfig = melroro.external_sync_config.FirstOrDefault(x => x.id == syncConfig.id);
                    expConfig.str_syncerror = ex.Message;
                    melroro.SaveChanges();
                    //Exportproject
                    var exportProject = melroro.external_sync.FirstOrDefault(x => x.id == externalSync.id);
                    exportProject.str_error = ex.Message;
                    melroro.SaveChanges();
                }
            }
        }
    }
}
