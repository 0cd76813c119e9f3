/*
 * Turns one time report carried in an external sync record into an XML voucher file, then marks
 * the sync record and its config as synced. Run parses the record's XML fragment and compares the
 * current and previous status to build a list of posting passes (Task). For every pass it emits
 * one transaction per qualifying report row, taking the amount sign and the account choice from
 * the pass. The voucher is serialized with fixed namespace prefixes and saved under a configured
 * folder. An exception inside the try is written to both records' error fields and to the log.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Linq.Expressions;
using System.Text;
using System.Xml;
using System.Xml.Linq;
using System.Xml.Serialization;
using JalraTor.EntityFramework;
using JalraTor.EntityFramework.Mapping;
using MelroroLibrary.Enums;
using MelroroLibrary.Extensions;
using MelroroLibrary.Formatting;
using MelroroLibrary.Logging;
using MelroroLibrary.Serialization;
using GalleVik.Export.Models.Timereport;

namespace GalleVik.Export
{
    public class Timereport {
        /// <summary>
        /// One posting pass over all report rows. DcFlag is the sign (+1 or -1) multiplied into
        /// every amount, and Project feeds the workorder.str_project mapping code. Account is the
        /// fallback GL account, Mapping is the mapping string from the sync config, and
        /// UseCounteraccount takes the row's counteraccount instead of its account.
        /// </summary>
        private class Task {
            public short DcFlag { get; set; }
            public string Project { get; set; }
            public string Account { get; set; }
            public string Mapping { get; set; }
            public bool UseCounteraccount { get; set; }
            public Task(short DcFlag, string Project, string Account, string Mapping, bool UseCounteraccount = false) {
                this.DcFlag = DcFlag;
                this.Project = Project;
                this.Account = Account;
                this.Mapping = Mapping;
                this.UseCounteraccount = UseCounteraccount;
            }
        }
        /// <summary>
        /// Exports a single time report: dsn opens the database, syncConfig supplies the
        /// str_parameter settings read below, and externalSync carries the report XML in str_data
        /// plus the ids used to write back completion or error. It returns early without updating
        /// either record when an approved report keeps its project or when no row qualifies.
        /// </summary>
        public static void Run(string dsn, external_sync_config syncConfig, external_sync externalSync) {
            using (var melroro = Entities.ConnectToSqlServer(dsn)) {
                try {
                    //Syncconfig parameters
                    var DateFormat = "yyyy-MM-dd";
                    // Every transaction is written in this fixed currency, whatever the config
                    // says.
                    var WriteInCurrency = "SEK";
                    // The quoted '##' is literal text in .NET date formatting; the result goes to
                    // Formater.DateAndSequenceFormat to build the BatchId.
                    var VoucherNoFormat = "yyyyMMdd'##'";
                    // Every amount is multiplied by one of these two signs. A normal posting uses
                    // +1 on the result side and -1 on the balance side, and a reversal swaps them.
                    short DefaultDcFlag = 1;
                    short ReverseDcFlag = -1;
                    var SaveAs = syncConfig.str_parameter4; //spara xml-data
                    var FilenameFormat = syncConfig.str_parameter11; //Mönster spara xml-data
                    var ReportClient = syncConfig.str_parameter1; //Bolag ex: 5564
                    var TransactionStatus = syncConfig.str_parameter2; //Verifikatstatus ex: AN
                    var WriteBackBatchNo = syncConfig.str_parameter12; //Filnamn i writeback
                    var VoucherType = syncConfig.str_parameter14; //Verifikatnotation
                    var TransType = syncConfig.str_parameter13; //Transaktionsart
                    var TaskAccount = syncConfig.str_parameter15; //Tidkontering konto resultatkonto
                    var TaskMapping = syncConfig.str_parameter16; //Tidkontering mappning resultatkonto
                    var ResultMapping = syncConfig.str_parameter7; //Resultat mappning arbetsplats ex: a,b,c,d,e,f,g
                    var BalanceMapping = syncConfig.str_parameter8; //Balansmappning arbetsplats ex: h,i,j,k,l,m,n
                    //End syncconfig parameters
                    var debug = new StringBuilder();
                    // str_data is treated as a fragment. Wrapping it in one root element lets
                    // XDocument.Parse accept data that holds several sibling elements.
                    var xml = XDocument.Parse($"<Timereport>{externalSync.str_data}</Timereport>");
                    var timereport = XSerialization.Deserialize<JalraTor.EntityFramework.Export.Models.Timereport.Timereport>(xml.Root);
                    // A null status becomes the enum value of -1; the checks below compare only
                    // against Approved.
                    var status = (TimereportStatus)timereport.Int_status.GetValueOrDefault(-1);
                    var statusprevious = (TimereportStatus)timereport.Int_status_previous.GetValueOrDefault(-1);
                    //Hämta arbetsorder
                    var wor = melroro.workorder.FirstOrDefault(x => x.id == timereport.Int_workorder);
                    var tasks = new List<Task>();

                    //Skulle kunna användas för att låta olika statusar definera olika konton i agresso, samt om de ska reverseras
                    if (statusprevious == TimereportStatus.Approved && status != TimereportStatus.Approved) {
                        tasks.Add(new Task(ReverseDcFlag, timereport.Str_project, TaskAccount, ResultMapping));
                        tasks.Add(new Task(DefaultDcFlag, timereport.Str_project, TaskMapping, BalanceMapping, true));
                    } else if(statusprevious == TimereportStatus.Approved && status == TimereportStatus.Approved) {
                        // With the project unchanged on a re-approval, the return skips both the
                        // export and the completion timestamps on the sync record and config.
                        if(timereport.Str_project == timereport.Str_project_previous) {
                            //Skip this task, project are the same
                            return;
                        }
                        //Projektet har bytts, använd tidigare projektet för reversering
                        tasks.Add(new Task(ReverseDcFlag, timereport.Str_project_previous, TaskAccount, ResultMapping));
                        tasks.Add(new Task(DefaultDcFlag, timereport.Str_project_previous, TaskMapping, BalanceMapping, true));
                    }

                    //specialfall: godkänd tidrapport, skapa motsvarande verifikation med omvänt tecken
                    if (status == TimereportStatus.Approved) {
                        tasks.Add(new Task(DefaultDcFlag, timereport.Str_project, TaskAccount, ResultMapping));
                        tasks.Add(new Task(ReverseDcFlag, timereport.Str_project, TaskMapping, BalanceMapping, true));
                    }

                    //Förbered export om tasksen innehåller någon post
                    if (tasks.Any()) {
                        // One ABWTransaction wraps the single voucher built below; Interface comes
                        // from str_parameter12.
                        var abwtransaction = new ABWTransaction() {
                            Interface = WriteBackBatchNo,
                            BatchId = Formater.DateAndSequenceFormat(VoucherNoFormat)
                        };
                        abwtransaction.ReportClient = ReportClient;
                        var voucher = new Voucher();
                        // DateTime.Parse uses the current culture; a Time_date it cannot read
                        // throws and lands in the catch.
                        var timeDate = DateTime.Parse(timereport.Time_date);
                        voucher.VoucherNo = timereport.Id;
                        voucher.VoucherType = VoucherType;
                        voucher.CompanyCode = ReportClient;
                        voucher.VoucherDate = timeDate.ToString(DateFormat);
                        // The zero-padded month follows the four-digit year, so month 7 of a year
                        // gives that year's digits followed by 07, a six-digit period.
                        voucher.Period = Convert.ToInt32($"{timeDate.Year}{timeDate.Month.ToString("00")}");
                        foreach (var task in tasks) {
                            foreach (var row in timereport.Row) {
                                // A row is kept for a pass when the pass's fallback account or
                                // either of the row's accounts is set. Each pass repeats all rows,
                                // so two passes over three qualifying rows give six transactions.
                                if (!string.IsNullOrEmpty(task.Account) || !string.IsNullOrEmpty(row.Str_voucher_account) || !string.IsNullOrEmpty(row.Str_voucher_counteraccount)) {
                                    var transaction = new Transaction();
                                    transaction.TransType = TransType;
                                    transaction.Description = row.Str_name;
                                    transaction.Status = TransactionStatus;
                                    // TransDate is the export time, while VoucherDate above holds
                                    // the report's own date.
                                    transaction.TransDate = DateTime.Now.ToString(DateFormat);
                                    // ExternalRef carries the writeback id, which links each line
                                    // to this sync record.
                                    transaction.ExternalRef = externalSync.int_writebackid;
                                    //Amounts
                                    transaction.Amounts.DcFlag = task.DcFlag;
                                    // The sign comes from the pass. For example, quantity 2 at buy
                                    // price 150 with DcFlag -1 gives -300. CurrAmount gets the
                                    // same value because the currency is fixed.
                                    transaction.Amounts.Amount = row.Dec_quantity * row.Dec_pricebuy * task.DcFlag;
                                    transaction.Amounts.CurrAmount = row.Dec_quantity * row.Dec_pricebuy * task.DcFlag;
                                    // The int cast truncates toward zero, so a quantity of 2.75
                                    // gives Number1 = 2 while Value1 keeps 2.75.
                                    transaction.Amounts.Number1 = (int)row.Dec_quantity;
                                    transaction.Amounts.Value1 = row.Dec_quantity;
                                    /*TRANSACTION DEBIT/CREDIT */
                                    //GL ByData
                                    //NOTE: Bydatafält måste existera i Agresso i form av antikoder för att det ska fungera när ByDatan exporteras. Dvs: Resan används inte. Behövs ändå för att mappa.
                                    var byDataCodes = new Dictionary<string, string>();
                                    byDataCodes.Add("workorder.str_project", task.Project);
                                    // Uses the work order's int_custom5 when it is set, otherwise
                                    // the report's salesman category.
                                    byDataCodes.Add("WorkorderCustom5OrSalesmanCategory", wor.int_custom5?.ToString() ?? timereport.Int_salesman_category);
                                    // When row.Int_supplier converts to a positive number, the
                                    // supplier is used and the article number fills the next code.
                                    // Otherwise the salesman category is used and the article code
                                    // is empty.
                                    byDataCodes.Add("SupplierOrSalesmanCategory", row.Int_supplier.ToInt() > 0 ? row.Int_supplier : timereport.Int_salesman_category);
                                    byDataCodes.Add("ArticleNoIfNotSupplierEmpty", row.Int_supplier.ToInt() > 0 ? row.Str_article_no.Truncate(6) : string.Empty);
                                    // The mapping turns the codes into named dimensions. Keys Dim1
                                    // to Dim7 are read below, and any key it does not return
                                    // becomes an empty string, so every dimension gets a value.
                                    var byData = SyncParameterMap.GetMappedData(task.Mapping, byDataCodes, wor, timereport);
                                    transaction.GLAnalysis.Dim1 = byData.ContainsKey("Dim1") ? byData["Dim1"] : string.Empty;
                                    transaction.GLAnalysis.Dim2 = byData.ContainsKey("Dim2") ? byData["Dim2"] : string.Empty;
                                    transaction.GLAnalysis.Dim3 = byData.ContainsKey("Dim3") ? byData["Dim3"] : string.Empty;
                                    transaction.GLAnalysis.Dim4 = byData.ContainsKey("Dim4") ? byData["Dim4"] : string.Empty;
                                    transaction.GLAnalysis.Dim5 = byData.ContainsKey("Dim5") ? byData["Dim5"] : string.Empty;
                                    transaction.GLAnalysis.Dim6 = byData.ContainsKey("Dim6") ? byData["Dim6"] : string.Empty;
                                    transaction.GLAnalysis.Dim7 = byData.ContainsKey("Dim7") ? byData["Dim7"] : string.Empty;
                                    // The result task takes the row's account and the balance task its
                                    // counteraccount, whatever the sign; either falls back to the task
                                    // account when empty.
                                    if (!task.UseCounteraccount) {
                                        transaction.GLAnalysis.Account = string.IsNullOrEmpty(row.Str_voucher_account) ? task.Account : row.Str_voucher_account;
                                    } else {
                                        transaction.GLAnalysis.Account = string.IsNullOrEmpty(row.Str_voucher_counteraccount) ? task.Account : row.Str_voucher_counteraccount;
                                    }
                                    // Same fixed currency as the amounts above.
                                    transaction.GLAnalysis.Currency = WriteInCurrency;
                                    /* END TRANSACTION DEBIT/CREDIT */
                                    voucher.Transaction.Add(transaction);
                                }
                            }
                        }
                        // Every row can be filtered out by the check above. Then no file is
                        // written, and the return leaves the sync record without a completion
                        // time, with only a log line.
                        if (!voucher.Transaction.Any()) {
                            Log.Write($"No verificationlines for {timereport.Id}, abort export", "rekylservice", true, true);
                            return;
                        }
                        // Each export holds exactly one voucher, which carries every pass's lines.
                        abwtransaction.Voucher.Add(voucher);
                        //Namespaces must be stated and defined for imports to proceed (Agresso & RestPro)
                        var ns = new XmlSerializerNamespaces(new[] {
                          new XmlQualifiedName("agrlib", "http://services.agresso.com/schema/ABWSchemaLib/2011/11/14"),
                          new XmlQualifiedName("agr", "http://services.agresso.com/schema/ABWTransaction/2011/11/14"),
                          new XmlQualifiedName("xsi", "http://www.w3.org/2001/XMLSchema-instance")
                        });
                        var doc = XSerialization.Serialize(abwtransaction, ns);
                        // Sets an explicit UTF-8 declaration with no standalone value on the saved
                        // file.
                        doc.Declaration = new XDeclaration("1.0", "utf-8", null);

                        //Spara trasaktion XML
                        if (!Path.IsPathRooted(SaveAs))
                            SaveAs = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, SaveAs);
                        if (!Directory.Exists(SaveAs))
                            Directory.CreateDirectory(SaveAs);
                        // The file name comes from FilenameFormat through Formater plus .xml, and
                        // UniqueFilename is applied before saving.
                        var saveTransactionAs = $"{Path.Combine(SaveAs, Formater.DateAndSequenceFormat(FilenameFormat))}.xml";
                        doc.Save(saveTransactionAs.UniqueFilename(), SaveOptions.None);
                        // The debug text is the serialized XML. When there are no passes it stays
                        // empty.
                        debug.AppendLine(doc.ToString());
                    }

                    //Uppdatera Tidrapport
                    var expSync = melroro.external_sync.FirstOrDefault(x => x.id == externalSync.id);
                    expSync.time_completed = DateTime.Now;
                    expSync.str_debugdata = debug.ToString();
                    // Two separate saves: the sync record's completion is stored first, then the
                    // config's sync time.
                    melroro.SaveChanges();
                    //Uppdatera SyncConfig
                    var expConfig = melroro.external_sync_config.FirstOrDefault(x => x.id == syncConfig.id);
                    expConfig.time_sync = DateTime.Now;
                    melroro.SaveChanges();
                } catch (Exception ex) {
                    //Uppdatera SyncConfig
                    var expConfig = melroro.external_sync_config.FirstOrDefault(x => x.id == syncConfig.id);
                    expConfig.str_syncerror = ex.Message;
                    melroro.SaveChanges();
                    //Uppdatera Tidrapport
                    var expSync = melroro.external_sync.FirstOrDefault(x => x.id == externalSync.id);
                    expSync.str_error = ex.Message;
                    melroro.SaveChanges();
                    Log.Write(ex.Message, "rekylservice", true, true);
                    Log.Write(ex.StackTrace, "rekylservice", true, true);
                }
            }
        }
    }
}
