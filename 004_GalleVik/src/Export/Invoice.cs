/*
 * Turns one stored sync record into an order XML file in an export folder and, when the linked
 * preinvoice has supplier invoices with stored bytes, also writes their PDFs and a document index
 * XML. Run reads its settings from the sync config, parses the record's invoice data, looks up the
 * preinvoice, customer and workorder rows, and builds one order detail line per article row or per
 * run of text rows. After the order file is saved, ExportInvoiceFiles handles the attachments, and
 * both XML texts are stored as debug data on the sync record before completion and sync times are
 * set. Any exception is logged, and its message is written to the config, the sync record and, for
 * preinvoice-type records, the preinvoice.
 */
using Newtonsoft.Json;
using System;
using System.Collections.Generic;
using System.Data.Entity;
using System.Data.Entity.Validation;
using System.Linq;
using System.IO;
using System.Text.RegularExpressions;
using System.Xml.Linq;
using MelroroLibrary.Extensions;
using MelroroLibrary.Logging;
using JalraTor.EntityFramework;
using Enums = MelroroLibrary.Enums;
using MelroroLibrary.Formatting;
using System.Xml.Serialization;
using MelroroLibrary.Serialization;
using MelroroLibrary.Tools;
using GalleVik.Export.Models.Invoice;
using GalleVik.Export.Models.InvoiceDocument;

namespace GalleVik.Export
{
    /// <summary>
    /// Has no instance state; every member is static, and each call to Run works on its own
    /// database context.
    /// </summary>
    public class Invoice
    {
        /// <summary>
        /// The caller passes the config that holds the file and order settings, and the sync record
        /// whose str_data holds the invoice XML and whose int_writebackid holds the preinvoice id
        /// as text.
        /// </summary>
        public static void Run(string dsn, external_sync_config syncConfig, external_sync externalSync)
        {
            // All reads and writes go through this one context, which is disposed when Run returns
            // on every path, including the early return and the catch block.
            using (Entities ef = Entities.ConnectToSqlServer(dsn))
            {
                #region Variables
                // Vi jobbar enbart i svenska
                var currency = "SEK";

                // Från syncconfig
                var writebackXmlNS = syncConfig.str_parameter1;
                // The same transfer value is used for the header's InvoiceControl and Status and
                // for every detail line's Status.
                var transfer = syncConfig.str_parameter2;
                var exportfolder = syncConfig.str_parameter4;
                var parametersFile = syncConfig.str_parameter7;
                // A pattern for DateAndSequenceFormat that yields the base file name; it is
                // replaced with a fixed pattern when a disponent invoice is made.
                var fileNames = syncConfig.str_parameter9;
                var transType = syncConfig.str_parameter10;
                var voucherType = syncConfig.str_parameter17;
                var sellerName = syncConfig.str_parameter18;
                var ordertype = syncConfig.str_parameter19;
                #endregion

                try
                {
                    // A relative folder is resolved against the application's base directory, so
                    // "Export" becomes BaseDirectory\Export.
                    if (!Path.IsPathRooted(exportfolder))
                        exportfolder = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, exportfolder);

                    if (!Directory.Exists(exportfolder))
                        Directory.CreateDirectory(exportfolder);
                    
                    // str_data holds element content without a root, so it is wrapped in an
                    // Invoice element to give XDocument.Parse a single root before it is
                    // deserialized.
                    var plist = XDocument.Parse($@"<Invoice>{externalSync.str_data}</Invoice>");
                    var invoice = plist.Root.Deserialize<JalraTor.EntityFramework.Export.Models.Invoice.Invoice>();

                    // The early-return branch below only touches the preinvoice when this id is
                    // above zero.
                    var preinvoiceId = externalSync.int_writebackid.ToInt(0);
                    var preinvoice = ef.preinvoice.FirstOrDefault(x => x.id == preinvoiceId);

                    // Without a customer number no file is written; the error goes to the sync
                    // record, and to the preinvoice for preinvoice-type records, and
                    // time_completed and time_sync stay unset.
                    if (string.IsNullOrEmpty(invoice.Str_no))
                    {
                        ef.external_sync.FirstOrDefault(x => x.id == externalSync.id).str_error = $@"Kundnummer saknas";
                        ef.SaveChanges();

                        // Om typen är preinvoice. Sätt str_exporterror till "Kundnummer saknas"
                        if (externalSync.int_writebackid != null && externalSync.int_objecttype == (int)Enums.External.ObjectType.Preinvoice && preinvoiceId > 0)
                        {
                            preinvoice.str_exporterror = $@"Kundnummer saknas";
                            ef.SaveChanges();
                        }

                        // Returning here skips the attachment export and all completion stamps, so
                        // the record stays marked with only the error.
                        return;
                    }

                    var salesmanId = Convert.ToInt32(invoice.Int_manager);
                    var salesman = ef.salesman.FirstOrDefault(x => x.id == salesmanId);

                    var importedCustomer = ef.imported_customer.FirstOrDefault(x => x.str_no == invoice.Str_no);

                    // The first row that carries a workorder id picks the main workorder, which
                    // decides the disponent case and is the mapping fallback for text rows.
                    var workorderId = invoice.Row.FirstOrDefault(x => x.Int_workorder.HasValue)?.Int_workorder;
                    var workorder = workorderId == null ? null : ef.workorder.FirstOrDefault(x => x.id == workorderId);

                    // A null writeback id converts to 0; text that is not numeric throws here, and
                    // the catch block records the error.
                    var writebackid = Convert.ToInt32(externalSync.int_writebackid);

                    // Ta kolumnerna till en disponentfaktura
                    int?[] disponentClients = new int?[]
                    { 
                        88000,
                        88101,
                        88201
                    };

                    // DÅ ska vi göra en disponentfaktura
                    bool doDisponentInvoice = workorder?.int_custom3 == 101 && disponentClients.Contains(workorder.int_custom2);

                    // Om vi ska göra disponentfaktura. Ta ett annat migningstecken
                    if (doDisponentInvoice)
                        fileNames = "'K58'yyMMdd'##'";

                    // Caches workorders already loaded so rows that share a workorder id query the
                    // database only once; it starts with the main workorder when there is one.
                    var workorders = new List<workorder>();
                    if (workorder != null) workorders.Add(workorder);

                    var orderExport = new ABWOrder();

                    // Beställning
                    orderExport.Order.OrderNo = GenerateOrderId(writebackid);
                    orderExport.Order.TransType = transType;
                    // Disponent invoices always use "MF"; all others take the voucher type from
                    // the config.
                    orderExport.Order.VoucherType = (doDisponentInvoice ? "MF" : voucherType);

                    // Period is the year followed by the two-digit month, read as one integer, so
                    // month 3 gives the year with "03" appended; if the date does not parse,
                    // Period keeps its default.
                    if (DateTime.TryParse(invoice.Time_date, out DateTime time_date))
                        orderExport.Order.Period = Convert.ToInt32($@"{time_date.Year}{time_date.Month.ToString("00")}");

                    // Orderheader
                    orderExport.Order.Header.InvoiceControl = transfer;
                    orderExport.Order.Header.OrderType = ordertype;
                    orderExport.Order.Header.Status = transfer; // Hämta från Melroro config
                    orderExport.Order.Header.ExtOrderRef = "290010";
                    
                    // A null writeback id leaves only the "Melroro:" prefix.
                    orderExport.Order.Header.ExtOrderId = $@"Melroro:{ externalSync.int_writebackid?.Trim()}";
                    orderExport.Order.Header.HeaderText = string.Empty;
                    orderExport.Order.Header.Currency = currency;
                    orderExport.Order.Header.ClientRef = writebackXmlNS;

                    // SELLER
                    // Försäljare
                    var sellerNameInfo = (preinvoice != null ? ef.salesman.FirstOrDefault(x => x.id == preinvoice.int_salesman)?.str_username ?? sellerName : sellerName);
                    // The seller is the preinvoice salesman's username, falling back to the
                    // configured seller name when there is no preinvoice, no salesman or no
                    // username; this one username is also replaced by the configured name.
                    if (sellerNameInfo == "exampleuser")
                        sellerNameInfo = sellerName;

                    // The same name fills the seller name, responsible and salesman fields.
                    orderExport.Order.Header.Seller.Name = sellerNameInfo;
                    orderExport.Order.Header.Seller.SellerReferences.Responsible = sellerNameInfo;
                    orderExport.Order.Header.Seller.SellerReferences.SalesMan = sellerNameInfo;

                    // BUYER
                    orderExport.Order.Header.Buyer.Name = invoice.Str_assigner;
                    // Stays null when no imported customer has the invoice's customer number.
                    orderExport.Order.Header.Buyer.CompRegNo = importedCustomer?.str_corporateno;
                    orderExport.Order.Header.Buyer.BuyerNo = invoice.Str_no;
                    orderExport.Order.Header.Buyer.BuyerReferences.Accountable = invoice.Str_invoicemarking;

                    // SHIPTO
                    // Refens eller huvudmarkering kommer inte hit.
                    orderExport.Order.Header.ShipTo = null;

                    // Order rader
                    Detail productDetail = null;

                    foreach (var row in invoice.Row.Where(x => !string.IsNullOrEmpty(x.Str_name)))
                    {
                        // Text rows only attach to a pending text line, never to an article line,
                        // because each article line is added and cleared in the same step.
                        if (row.Str_type_of_row == "T")
                        {
                            // IF no product Info
                            if (productDetail == null)
                            {
                                productDetail = new Detail()
                                {
                                    LineNo = orderExport.Order.Details.Detail.Count + 1,
                                    Status = transfer,
                                    Price = 0,
                                    DiscountPct = 0,
                                    LineTotal = 0,
                                    UnitCode = "ST",
                                    Quantity = 1,
                                    BuyerProductCode = "TXT",
                                    BuyerProductDescr = row.Str_name
                                };

                                // The cache is checked first, and the database only when the row's
                                // workorder is not cached yet.
                                var workorderRow = row.Int_workorder.HasValue ? workorders.FirstOrDefault(x => x.id == row.Int_workorder.Value) : null;

                                if (workorderRow == null && row.Int_workorder.HasValue)
                                {
                                    workorderRow = ef.workorder.FirstOrDefault(x => x.id == row.Int_workorder.Value);
                                    if (workorderRow != null) workorders.Add(workorderRow);
                                }

                                // The text line's reference codes come from the row's own
                                // workorder, or from the main workorder when the row has none,
                                // plus the imported customer.
                                var mappedInfo = JalraTor.EntityFramework.Mapping.SyncParameterMap.GetMappedData(parametersFile, workorderRow ?? workorder, importedCustomer);

                                foreach (string j in mappedInfo.Keys)
                                    productDetail.DetailInfo.ReferenceCode.Add(new ReferenceCode() { Code = j, Value = mappedInfo[j] });
                            }
                            else
                                productDetail.ProductSpecification.Add(new ProductSpecification() { Info = row.Str_name, SeqNo = productDetail.ProductSpecification.Count + 1 });
                        }
                        else
                        {
                            // Flushes a pending text line first, so LineNo, taken as Count + 1
                            // when a line is created, stays consecutive.
                            if (productDetail != null)
                                orderExport.Order.Details.Detail.Add(productDetail);

                            // Skapa ny
                            productDetail = new Detail()
                            {
                                LineNo = orderExport.Order.Details.Detail.Count + 1,
                                Status = transfer,
                                BuyerProductCode = row.Str_imported_articleno,
                                BuyerProductDescr = row.Str_name,
                                Price = row.Dec_price ?? null,
                                DiscountPct = row.Dec_discount != null ? (float?)row.Dec_discount ?? null : null,
                                LineTotal = row.Dec_pricesum,
                                UnitCode = row.Str_unit,
                                Quantity = row.Dec_quantity != null ? (float?)row.Dec_quantity ?? null : null
                            };

                            // Every article line gets UseLineTotal 1 and tax code "20"; TaxSystem
                            // is set only when Int_buildservice is 1.
                            productDetail.DetailInfo.UseLineTotal = 1;
                            productDetail.DetailInfo.TaxCode = "20";
                            
                            if (invoice.Int_buildservice == 1)
                                productDetail.DetailInfo.TaxSystem = "OS";

                            var workorderRow = row.Int_workorder.HasValue ? workorders.FirstOrDefault(x => x.id == row.Int_workorder.Value) : null;

                            if (workorderRow == null && row.Int_workorder.HasValue)
                            {
                                workorderRow = ef.workorder.FirstOrDefault(x => x.id == row.Int_workorder.Value);
                                if (workorderRow != null) workorders.Add(workorderRow);
                            }

                            // The key holds the split reference when it is above zero, else the
                            // workorder id, else an empty string; split reference 0 with workorder
                            // id 55 gives "55".
                            var tmpWorkorderRow = new Dictionary<string, string>();
                            tmpWorkorderRow.Add("SplitreferenceOrWorkorderId", (workorderRow?.int_splitreference.GetValueOrDefault(0) > 0 ? workorderRow.int_splitreference.ToString() : workorderRow?.id.ToString() ?? string.Empty));

                            // Unlike text rows, article rows pass no main-workorder fallback, so a
                            // row without its own workorder maps with a null workorder.
                            var mappedInfo = JalraTor.EntityFramework.Mapping.SyncParameterMap.GetMappedData(parametersFile, tmpWorkorderRow, workorderRow, importedCustomer);

                            foreach (var i in mappedInfo.Keys)
                                productDetail.DetailInfo.ReferenceCode.Add(new ReferenceCode() { Code = i, Value = mappedInfo[i] });

                            // The article line is added at once and the pending slot cleared, so
                            // text rows that follow start a new text line.
                            orderExport.Order.Details.Detail.Add(productDetail);

                            productDetail = null;
                        }
                    }

                    // Details
                    if (productDetail != null) orderExport.Order.Details.Detail.Add(productDetail);

                    // Summary
                    orderExport.Order.Summary.TotalExclTax = orderExport.Order.Details.Detail.Where(x => x.LineTotal.HasValue).Sum(x => x.LineTotal.Value);

                    // TotalExclTax, set above, is the sum of all line totals that have a value,
                    // text lines adding 0. These prefixes are bound to the order schema namespaces
                    // when serializing.
                    var ns = new XmlSerializerNamespaces();
                    ns.Add("agrlib", "http://services.agresso.com/schema/ABWSchemaLib/2011/11/14");
                    ns.Add("agr", "http://services.agresso.com/schema/ABWOrder/2011/11/14");
                    ns.Add("xsi", "http://www.w3.org/2001/XMLSchema-instance");

                    // The serialized result is parsed again so an XML declaration with UTF-8
                    // encoding can be set before saving.
                    var serialized = XSerialization.Serialize(orderExport, ns);
                    serialized = XDocument.Parse(serialized.ToString());
                    serialized.Declaration = new XDeclaration("1.0", "UTF-8", null);

                    // The generated name is reused as the suffix of the attachment index file
                    // name.
                    var exportfile = MelroroLibrary.Formatting.Formater.DateAndSequenceFormat(fileNames);
                    var filename = Path.Combine(exportfolder, $@"{exportfile}.xml");

                    serialized.Save(filename.UniqueFilename(), SaveOptions.None);

                    // Collects the supplier invoice ids from lines that belong to this preinvoice
                    // and whose exclude flag is null or 0; duplicate ids collapse in the Contains
                    // filter that follows.
                    var lineIdList = ef.supplierinvoice_line.Where(x => x.int_preinvoice == writebackid && (x.int_exclude == null || x.int_exclude == 0)).Select(x => x.int_supplierinvoice).ToList();

                    // Hämta alla bilagor
                    string ds05 = ExportInvoiceFiles(ef.supplierinvoice.Where(x => lineIdList.Contains(x.id) && x.bin_invoice != null).ToList()
                                                        , orderExport.Order.OrderNo.ToString()
                                                        , writebackXmlNS
                                                        , externalSync.int_writebackid?.Trim()
                                                        , exportfolder
                                                        , exportfile
                                                    );

                    // Spara
                    var tmpExternalSync = ef.external_sync.FirstOrDefault(x => x.id == externalSync.id);
                    // Completion is only stamped after the order file and any attachments have
                    // been written.
                    tmpExternalSync.time_completed = DateTime.Now;
                    // Debug data holds the order XML under LG04 and the attachment index under
                    // DS05, which is empty when no supplier invoice had bytes.
                    tmpExternalSync.str_debugdata = $@"LG04:{Environment.NewLine}{serialized}{Environment.NewLine}DS05:{Environment.NewLine}{ds05}";

                    ef.SaveChanges();

                    // Nu är vi klara
                    ef.external_sync_config.FirstOrDefault(x => x.id == syncConfig.id).time_sync = DateTime.Now;
                    // The config's sync time is only advanced when the whole export succeeded.
                    ef.SaveChanges();

                }
                catch (Exception ex)
                {
                    // Logs first, so the exception is recorded even if the error writes that
                    // follow fail.
                    Log.Error(ex, "rekylservice", true, true);

                    // The same message is stored on both the config and the sync record, each with
                    // its own save.
                    ef.external_sync_config.FirstOrDefault(x => x.id == syncConfig.id).str_syncerror = ex.Message;
                    ef.SaveChanges();

                    ef.external_sync.FirstOrDefault(x => x.id == externalSync.id).str_error = ex.Message;
                    ef.SaveChanges();

                    // Om typen är preinvoice. Sätt str_exporterror
                    if (externalSync.int_writebackid != null && externalSync.int_objecttype == (int)Enums.External.ObjectType.Preinvoice)
                    {
                        // The id is parsed again here because the exception may come before the
                        // earlier parse in the try block.
                        var preinvoiceId = externalSync.int_writebackid.ToInt(0);

                        if (preinvoiceId > 0)
                        {
                            // The message is cut to 255 characters before it is stored on the
                            // preinvoice.
                            ef.preinvoice.FirstOrDefault(x => x.id == preinvoiceId).str_exporterror = ex.Message.Truncate(255);
                            ef.SaveChanges();
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Writes each supplier invoice's bytes as a PDF into saveFilePath and builds a document
        /// index with one page per file, numbered from 1; the page entries point at a fixed network
        /// folder and not at saveFilePath. Returns the index XML text, or an empty string with
        /// nothing written when the list is empty.
        /// </summary>
        private static string ExportInvoiceFiles(List<JalraTor.EntityFramework.supplierinvoice> invoiceFileList, string reference, string client, string writebackId, string saveFilePath, string fileName)
        {
            if (!invoiceFileList.Any())
                return string.Empty;

            var d = new ABWDocument();

            d.Header = string.Empty;

            // Document info
            d.Documents.Document.ExternalDocId = writebackId;
            // The document is indexed by the client value and the order number passed in as
            // reference, both marked as final by the "1" flags.
            d.Documents.Document.DocType = "BILAGA_SO13";
            d.Documents.Document.DocIndex1 = client;
            d.Documents.Document.DocIndex1OK = "1"; // 1 = Yes, 0 = Temporary
            d.Documents.Document.DocIndex2 = reference;
            d.Documents.Document.DocIndex2OK = "1"; // 1 = Yes, 0 = Temporary

            var pageNo = 1;

            // Load files
            foreach (var item in invoiceFileList)
            {
                // The name joins supplier name, invoice number, document number and writeback id,
                // then keeps only A–Z, a–z and digits, so "Acme AB", "F-12", 3 and "77" give
                // "AcmeABF12377.pdf".
                var filename = $@"{item.str_supplier_name}{item.str_invoice_number}{item.int_documentno}{writebackId}";
                filename = $@"{Regex.Replace(filename, "[^a-zA-Z\\d]", "")}.pdf";

                d.Documents.Document.Pages.Page.Add(new Page()
                {
                    PageNo = pageNo.ToString(),
                    Filename = Path.Combine(@"\\fileserver.example\data$\Allmdata_Adm\System\Agresso\agrprod\Data Import\Rekylbilagor", filename)
                });

                pageNo++;

                // The bytes go to the local export folder under the same name that the index page
                // refers to.
                File.WriteAllBytes(Path.Combine(saveFilePath, filename), item.bin_invoice);
            }

            var ns = new XmlSerializerNamespaces();
            ns.Add("ns1", "http://services.agresso.com/schema/ABWDocument/2005/05/13");
            ns.Add("ns2", "http://services.agresso.com/schema/ABWSchemaLib/2005/05/13");
            ns.Add("xsi", "http://www.w3.org/2001/XMLSchema-instance");

            var serialized = XSerialization.Serialize(d, ns);
            serialized = XDocument.Parse(serialized.ToString());
            serialized.Declaration = new XDeclaration("1.0", "UTF-8", null);

            // The index file is named "DS05_" plus the order file's base name, which ties the two
            // files together.
            var filename2 = Path.Combine(saveFilePath, $@"DS05_{fileName}.xml");

            serialized.Save(filename2.UniqueFilename(), SaveOptions.None);

            // The returned text is the same XML that was saved, declaration settings included.
            return serialized.ToString();
        }

        #region Code Generator
        /// <summary>
        /// Adds the writeback id to a fixed base, so id 123 gives order number 80100123.
        /// </summary>
        private static long? GenerateOrderId(int input)
        {
            return Convert.ToInt64(80100000 + input);
        }

        /// <summary>
        /// Builds the number from a sequence pattern and converts the text to a long; output that
        /// is not numeric throws.
        /// </summary>
        private static long? GenerateOrderId()
        {
            return Convert.ToInt64(MelroroLibrary.Formatting.Formater.DateAndSequenceFormat("'80'######"));
        }
        #endregion
    }
}
