/*
 * Pulls invoice rows from a remote view through the AgressoAPI helper, turns each new voucher into
 * a supplierinvoice with its lines in an Entity Framework database, and attaches a merged PDF of
 * the voucher's files built by PdfMerger. Run drives the steps in a fixed order: connect the
 * clients, load and filter rows and lookup tables, import new vouchers, then two repair passes
 * that fill in missing or rebuilt documents. The db property opens one shared context lazily, and
 * the finally block closes its connection. The instance flags anyUpdates and anySkipped decide
 * whether time_sync is advanced, while two static flags can switch repair passes off for the rest
 * of the process.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.Entity;
using System.Linq;
using System.Xml.Linq;
using JalraTor.EntityFramework;
using JalraTor.EntityFramework.Comparing;
using Melroro.Tools.Pdf;
using Melroro.Tools.Pdf.Exceptions;
using GalleVik.DocArchiveService;
using GalleVik.Import.Models;
using GalleVik.QueryEngineService;
using MelroroLibrary.Extensions;
using MelroroLibrary.Logging;
using MelroroLibrary.Serialization;

namespace GalleVik.Import
{
	public class Invoice
	{
		private const string LOGGER_FILENAME = "rekylservice";

		/// <summary>
		/// Static, so shared by every Invoice in the process: FixMissingPDFDocuments clears it
		/// after a pass with no conversion failures, and later runs then skip that pass.
		/// </summary>
		private static bool fixMissingPDFDocuments = true;
		/// <summary>
		/// Starts false and the shown code only ever sets it to false, so FixTiffPDFDocuments
		/// returns at once unless this value is changed.
		/// </summary>
		private static bool fixTiffPDFDocuments = false;

		/// <summary>
		/// Set only by the two repair passes when they save a document; Run reads it to decide
		/// whether to advance time_sync.
		/// </summary>
		private bool anyUpdates;

		/// <summary>
		/// Set by ImportInvoice when at least one voucher could not be converted; it keeps
		/// time_sync from moving, so the next run reads from the same FetchFrom.
		/// </summary>
		private bool anySkipped;

		/// <summary>
		/// Reads connection settings out of the generic string parameters of external_sync_config;
		/// the numbering is not in order, e.g. the client comes from str_parameter3 and the
		/// password from str_parameter4, and parameters 7 and 8 are not read.
		/// </summary>
		internal class ConfigClass
		{
			public string DSN { get; private set; }

			public string AGGRESSO_ENDPOINT { get; private set; }

			public string AGGRESSO_USERNAME { get; private set; }

			public string AGRESSO_PASSWORD { get; private set; }

			public string AGRESSO_CLIENT { get; private set; }

			public string AGRESSO_VIEW { get; private set; }

			public string AGRESSO_INVOICEFILE_VIEW { get; private set; }

			public string CLOUDCONVERT_ENDPOINT { get; private set; }

			public string CLOUDCONVERT_APIKEY { get; private set; }

			public string DOMAIN_USER { get; private set; }

			public string DOMAIN_PASSWORD { get; private set; }

			public ConfigClass(string dsn, external_sync_config syncConfig)
			{
				DSN = dsn;
				AGGRESSO_ENDPOINT = syncConfig.str_parameter1;
				AGGRESSO_USERNAME = syncConfig.str_parameter2;
				AGRESSO_PASSWORD = syncConfig.str_parameter4;
				AGRESSO_CLIENT = syncConfig.str_parameter3;
				AGRESSO_VIEW = syncConfig.str_parameter5;
				AGRESSO_INVOICEFILE_VIEW = syncConfig.str_parameter6;
				CLOUDCONVERT_ENDPOINT = syncConfig.str_parameter9;
				CLOUDCONVERT_APIKEY = syncConfig.str_parameter10;
				DOMAIN_USER = syncConfig.str_parameter11;
				DOMAIN_PASSWORD = syncConfig.str_parameter12;
			}
		}

		/// <summary>
		/// Backing field for db; stays null until the first access.
		/// </summary>
		private Entities _db;

		internal ConfigClass Config { get; }

		private external_sync_config syncConfig;
		private IntegrationHelper AgressoAPI;
		private PdfMerger PdfMerger;
		/// <summary>
		/// Lower bound on Last_update for rows kept by InitData; Run sets it from time_sync, or
		/// MinValue when that is null so every row passes.
		/// </summary>
		private DateTime FetchFrom = DateTime.MinValue;
		/// <summary>
		/// Compared with Arrival_date and Due_date; a date equal to it is treated as absent.
		/// </summary>
		private readonly DateTime MIN_DATETIME = new DateTime(1900, 1, 1);

		/// <summary>
		/// Creates the context and opens its connection on first use, then returns the same context
		/// for the whole run, so every query and save in this class shares one connection.
		/// </summary>
		private Entities db
		{
			get
			{
				if (_db == null)
				{
					_db = Entities.ConnectToSqlServer(Config.DSN);
					_db.Database.Connection.Open();
				}

				return _db;
			}
		}

		/// <summary>
		/// Rows from the view that passed the InitData filter; it must be filled before
		/// ImportInvoice runs.
		/// </summary>
		private List<Models.Invoice> InvoiceList;

		/// <summary>
		/// Lookup tables loaded whole into memory by InitData and searched in memory during the
		/// import; they stay null when no invoice rows passed the filter.
		/// </summary>
		private List<workorder> WorkorderList;

		private List<imported_supplier> SupplierList;

		private List<supplierinvoice> SupplierInvoiceList;

		private List<supplierinvoice_config> SupplierinvoiceConfigList;

		/// <summary>
		/// Only stores settings; nothing connects until Run.
		/// </summary>
		public Invoice(string dsn, external_sync_config syncConfig)
		{
			this.syncConfig = syncConfig;
			Config = new ConfigClass(dsn, syncConfig);
		}

		/// <summary>
		/// Steps must run in this order: InitData needs AgressoAPI from InitAPIInstance, and
		/// ImportInvoice needs the lists InitData fills. Vouchers stored without a document by the
		/// import are then picked up by FixMissingPDFDocuments in the same run.
		/// </summary>
		public void Run()
		{
			try
			{
				Log.Write("Start invoice import from Agresso", LOGGER_FILENAME, true, true);
				// A null time_sync means every row in the view is read.
				FetchFrom = (syncConfig.time_sync ?? DateTime.MinValue);
				// Taken before any fetching, so rows whose Last_update falls during the run stay
				// above the stored mark and are read again next time.
				var runStarted = DateTime.Now;
				InitAPIInstance();
				InitData();
				ImportInvoice();
				FixMissingPDFDocuments();
				FixTiffPDFDocuments();

				// time_sync is written only when a repair pass stored something. Importing new
				// invoices alone does not set anyUpdates, so it does not move FetchFrom forward.
				// It is not written when a voucher was skipped, and it is set to the start of the run.
				if (anyUpdates && !anySkipped)
				{
					db.external_sync_config.FirstOrDefault(x => x.id == syncConfig.id).time_sync = runStarted;
					db.SaveChanges();
				}
			}
			catch (Exception e)
			{
				// Any exception from the pass ends here. Its message is stored on the sync
				// configuration through a separate context, so changes not yet saved are dropped.
				using (var errorDb = Entities.ConnectToSqlServer(Config.DSN))
				{
					errorDb.external_sync_config.FirstOrDefault(x => x.id == syncConfig.id).str_syncerror = e.Message;
					errorDb.SaveChanges();
				}
				Log.Write(e.Message, LOGGER_FILENAME, true, true);
				Log.Write(e.StackTrace, LOGGER_FILENAME, true, true);
			}
			finally
			{
				// Goes through the db property, so it runs even when the pass failed before any
				// database access.
				CloseConnection();
			}
		}

		private void InitAPIInstance()
		{
			// Builds the view client and the PDF merger once per run; both are reused for every
			// voucher.
			AgressoAPI = IntegrationHelper.Instance(
				Config.AGGRESSO_ENDPOINT,
				Config.AGGRESSO_USERNAME,
				Config.AGRESSO_PASSWORD,
				Config.AGRESSO_CLIENT,
				Config.DOMAIN_USER,
				Config.DOMAIN_PASSWORD);

			PdfMerger = new PdfMerger(Config.CLOUDCONVERT_ENDPOINT, Config.CLOUDCONVERT_APIKEY);
		}

		private void InitData()
		{
			XDocument s = null;

			try
			{
				// Null criteria fetch the whole configured view; the full XML is held in memory
				// until the rows are deserialized.
				s = AgressoAPI.GetViewDataAsXML(Config.AGRESSO_VIEW, null);

				// Each AgressoQE element becomes one Models.Invoice. Rows are kept only when
				// Last_update is strictly after FetchFrom and the account does not start with 9 or
				// 3; for example accounts 3010 and 9100 are dropped, 4010 is kept.
				InvoiceList = XSerialization.Deserialize<Models.Invoice>(s.Root.Elements("AgressoQE").ToList())
					.Where(x => x.Last_update > FetchFrom
					&& !x.Account.StartsWith("9") && !x.Account.StartsWith("3")).ToList();

				Log.Write($"InvoiceList.Count() {InvoiceList.Count()}", LOGGER_FILENAME, true, true);
			}
			catch (Exception e)
			{
				throw e;
			}
			finally
			{
				s = null; // make sure this large file is released for GC as soon as possible.
			}

			// With no rows the lookup tables are not loaded; ImportInvoice checks the same
			// condition and returns before using them.
			if (!InvoiceList.Any()) return;

			WorkorderList = db.workorder.ToList();
			SupplierList = db.imported_supplier.ToList();
			SupplierInvoiceList = db.supplierinvoice.ToList();
			SupplierinvoiceConfigList = db.supplierinvoice_config.ToList();
		}

		/// <summary>
		/// Imports each new voucher as one supplierinvoice header plus one line per row that maps
		/// to a workorder. A voucher whose files fail to convert is skipped and counted, and the
		/// count is written to str_syncerror at the end.
		/// </summary>
		private void ImportInvoice()
		{
			// Written to dec_quantity on every line; it never changes, so each line has quantity
			// 1.
			int gradering = 1;
			int noInvoiceCount = 0;

			if (!InvoiceList.Any()) return;

			// Only the Added side of the comparison is used; rows the comparer matches to stored
			// supplier invoices are ignored, so changes to already imported vouchers are not
			// applied here.
			var diffResult = Comparer.CompareList(SupplierInvoiceList, InvoiceList);

			if (!diffResult.Added.Any())
			{
				Log.Write("No new invoices", LOGGER_FILENAME, true, true);
				return;
			}

			Log.Write($"New invoices: {diffResult.Added.Count()}", LOGGER_FILENAME, true, true);

			// Each distinct Voucher_no becomes one header; all rows sharing it are its lines.
			List<string> distinctVoucher = diffResult.Added.GroupBy(x => x.Voucher_no).Select(x => x.Key).ToList();

			foreach (var voucherNo in distinctVoucher)
			{
				List<supplierinvoice_line> addLines = new List<supplierinvoice_line>();

				var grouping = diffResult.Added.Where(x => x.Voucher_no == voucherNo).ToList();
				var invoiceHeader = grouping.FirstOrDefault();
				// A supplier missing from imported_supplier leaves supplierObj null; the header
				// then gets null name and numbers, and each line gets the text LevUE.
				var supplierObj = SupplierList.FirstOrDefault(x => x.str_number == invoiceHeader?.Apar_id);
				int lineNo = 1;

				// Files are fetched and merged before any line is built, so a conversion failure
				// skips the voucher without writing anything.
				var invoicesImages = FindInvoiceFiles(invoiceHeader?.Voucher_no);
				bool containsUnprocessedInvoices = false;
				var invoiceFileBinaries = GetInvoiceFileBytes(invoicesImages, out containsUnprocessedInvoices);

				if (containsUnprocessedInvoices)
				{
					noInvoiceCount++;
					continue;
				}

				foreach (var invoice in grouping)
				{
					// Dim_4 is matched against the workorder id as text; rows without a match
					// still count in the header totals but get no line.
					var workoder = WorkorderList.FirstOrDefault(x => x.id.ToString() == invoice.Dim_4);
					// The project is found by the workorder's three project number parts.
					var project = workoder == null ? null : db.project.FirstOrDefault(x => x.int_project0 == workoder.int_project0 && x.int_project1 == workoder.int_project1 && x.int_project2 == workoder.int_project2);
					// Config lookup falls back in order: same project id, same project str_no,
					// same company, then account match. The company step finds a match whenever
					// any config has this company, so the account step runs only when none does.
					var supplierInvoiceConfig = SupplierinvoiceConfigList.FirstOrDefault(x => project != null && x.int_project == project.id);

					if (supplierInvoiceConfig == null)
					{
						supplierInvoiceConfig = SupplierinvoiceConfigList.FirstOrDefault(x => project != null && x.str_no == project.str_no);
					}

					if (supplierInvoiceConfig == null)
					{
						supplierInvoiceConfig = SupplierinvoiceConfigList.FirstOrDefault(x => x.int_company == syncConfig.int_company);
					}

					if (supplierInvoiceConfig == null)
					{
						foreach (var item in SupplierinvoiceConfigList)
						{
							// An exact account match wins; otherwise a pattern containing *
							// matches by the text before the first *, e.g. 40* matches account
							// 4012. The first config in list order that matches is taken.
							if (item.str_account_number == invoice.Account)
							{
								supplierInvoiceConfig = item;
								break;
							}
							else if (item.str_account_number.Contains("*") && invoice.Account.StartsWith(item.str_account_number.Substring(0, item.str_account_number.IndexOf("*", StringComparison.CurrentCulture))))
							{
								supplierInvoiceConfig = item;
								break;
							}
						}
					}

					if (workoder != null)
					{
						// Lines are created only for rows with a workorder; int_locked is set to 1
						// and the account text is a fixed placeholder.
						supplierinvoice_line line = new supplierinvoice_line()
						{
							str_account_number = invoice.Account,
							str_profit_centre = string.Empty,
							str_project = workoder.str_project,
							dec_amount = invoice.Amount,
							int_lineno = lineNo,
							str_auto = string.Empty,
							int_insertspcs = 0,
							int_locked = 1,
							str_account_text = "???"
						};

						line.int_project0 = workoder.int_project0;
						line.int_project1 = workoder.int_project1;
						line.int_project2 = workoder.int_project2;

						line.int_sessionid = null;
						// An Arrival_date equal to MIN_DATETIME is replaced by the current time.
						line.time_created = invoice.Arrival_date == MIN_DATETIME ? DateTime.Now : invoice.Arrival_date;
						line.time_modified = null;
						line.int_workorder = workoder.id;
						line.dec_quantity = gradering;
						// Pricing fields copy from the chosen config, or are null when no config
						// matched.
						line.int_exclude = supplierInvoiceConfig?.int_exclude;
						line.dec_chargepercent = supplierInvoiceConfig?.dec_chargepercent;
						line.dec_overheadpercent = supplierInvoiceConfig?.dec_overheadpercent;
						line.dec_maxcharge = supplierInvoiceConfig?.dec_maxcharge;
						line.dec_invoicesum = invoice.Amount;
						line.str_invoicetext = supplierObj == null ? "LevUE" : string.Empty;
						line.str_article_no = supplierInvoiceConfig?.str_article_no;

						var temp = line;

						// Incremented only when a line is added, so line numbers run 1, 2, 3
						// without gaps even when rows are skipped.
						lineNo++;

						addLines.Add(temp);
					}
				}

				// A voucher where no row had a workorder writes nothing, not even a header.
				if (addLines.Any())
				{
					var tempSupplierInvoice = new supplierinvoice()
					{
						int_documentno = voucherNo.ToInt(),
						int_company = syncConfig.int_company,
						int_status = 3, //To status to not get any mails
					};

					// Type comes from the sum of all rows of the voucher, including rows without a
					// line: rows of 100 and -150 give -50 and type K; a sum of exactly 0 also
					// gives K.
					tempSupplierInvoice.str_type_of_invoice = grouping.Sum(x => x.Amount) > 0 ? "F" : "K";
					tempSupplierInvoice.str_supplier_number = invoiceHeader.Apar_id;
					tempSupplierInvoice.str_supplier_name = supplierObj?.str_name;
					tempSupplierInvoice.str_customer_number = supplierObj?.str_our_customer_number;
					tempSupplierInvoice.str_invoice_number = invoiceHeader.Ext_inv_ref;
					tempSupplierInvoice.str_organisation_number = supplierObj?.str_organisation_number;
					tempSupplierInvoice.str_profit_centre = string.Empty;
					tempSupplierInvoice.str_project = string.Empty;
					tempSupplierInvoice.int_constructionvat = 0;
					tempSupplierInvoice.dec_total = grouping.Sum(x => x.Amount);
					tempSupplierInvoice.dec_cargo_fee = 0;
					tempSupplierInvoice.dec_vat_amount = 0;
					tempSupplierInvoice.str_currency_code = "SEK";
					tempSupplierInvoice.dec_currency_rate = 0;
					tempSupplierInvoice.str_notes = string.Empty;
					tempSupplierInvoice.str_credit_number = string.Empty;
					tempSupplierInvoice.int_ignore_check_invnr = 0;
					tempSupplierInvoice.time_lock = invoiceHeader.Voucher_date;
					tempSupplierInvoice.int_project0 = 0;
					tempSupplierInvoice.int_project1 = 0;
					tempSupplierInvoice.int_project2 = 0;
					tempSupplierInvoice.str_invoice_date = invoiceHeader.Voucher_date.ToShortDateString();
					// A Due_date equal to MIN_DATETIME leaves the due date null; other dates are
					// formatted with the current culture's short date pattern.
					tempSupplierInvoice.str_due_date = invoiceHeader.Due_date == MIN_DATETIME ? null : invoiceHeader.Due_date.ToShortDateString();
					tempSupplierInvoice.int_exported = 0;
					tempSupplierInvoice.time_created = invoiceHeader.Arrival_date == MIN_DATETIME ? DateTime.Now : invoiceHeader.Arrival_date;
					tempSupplierInvoice.time_modified = DateTime.Now;
					tempSupplierInvoice.int_lock_salesman = null;
					tempSupplierInvoice.int_lock_sessionid = null;
					tempSupplierInvoice.str_exporterror = string.Empty;

					// The auto type is always F, even when str_type_of_invoice above is K.
					tempSupplierInvoice.str_auto_type_of_invoice = "F";
					tempSupplierInvoice.str_auto_supplier_number = invoiceHeader.Apar_id;
					tempSupplierInvoice.str_auto_supplier_name = supplierObj?.str_name;
					tempSupplierInvoice.str_auto_customer_number = supplierObj?.str_our_customer_number;
					tempSupplierInvoice.str_auto_invoice_number = invoiceHeader.Ext_inv_ref;
					tempSupplierInvoice.str_auto_organisation_number = supplierObj?.str_organisation_number;
					tempSupplierInvoice.str_auto_profit_centre = string.Empty;
					tempSupplierInvoice.str_auto_project = string.Empty;
					tempSupplierInvoice.int_auto_constructionvat = 0;
					tempSupplierInvoice.dec_auto_total = grouping.Sum(x => x.Amount);
					tempSupplierInvoice.dec_auto_cargo_fee = 0;
					tempSupplierInvoice.dec_auto_vat_amount = 0;
					tempSupplierInvoice.str_auto_currency_code = "SEK";
					tempSupplierInvoice.dec_auto_currency_rate = 0;
					tempSupplierInvoice.str_auto_credit_number = string.Empty;
					tempSupplierInvoice.int_linetemplate = 0;
					tempSupplierInvoice.str_tokens = null;
					tempSupplierInvoice.int_processed_for_training = 0;
					tempSupplierInvoice.str_tagged_ocrdata = null;
					tempSupplierInvoice.int_exclude_for_training = 1;
					tempSupplierInvoice.str_proposed_accounts = null;
					tempSupplierInvoice.str_proposed_attesters = null;
					tempSupplierInvoice.str_debug_data = string.Empty;
					tempSupplierInvoice.str_hash = string.Empty;
					tempSupplierInvoice.int_automatic_suggestions = 0;
					tempSupplierInvoice.int_email = 0;
					tempSupplierInvoice.int_fraud_score = 0;
					tempSupplierInvoice.str_comments = string.Empty;
					tempSupplierInvoice.int_verifystatus = 1; // Should be 1 with relation to int_status
					tempSupplierInvoice.int_deleted = null;

					// Null when the voucher has no supported files; FixMissingPDFDocuments looks
					// for exactly these rows.
					tempSupplierInvoice.bin_invoice = invoiceFileBinaries;
					
					// Insert Supplierinvoice start
					var supplier = tempSupplierInvoice;

					// The header is saved alone first so supplier.id is filled in, which the lines
					// need as their foreign key before the second save.
					db.Entry(supplier).State = EntityState.Added;

					db.SaveChanges();

					foreach (var addLine in addLines)
					{
						addLine.int_supplierinvoice = supplier.id;
						db.Entry(addLine).State = EntityState.Added;
					}

					db.SaveChanges();
				}
			}

			// Runs after all vouchers; the message's wording switches between singular and plural
			// by the count, and it overwrites any earlier str_syncerror.
			if (noInvoiceCount > 0)
			{
				anySkipped = true;
				var value = db.external_sync_config.FirstOrDefault(x => x.id == syncConfig.id);
				if (noInvoiceCount > 1)
				{
					value.str_syncerror = $"{noInvoiceCount} fakturor vart inte processade, taket för konvertering nådd.";
				}
				else
				{
					value.str_syncerror = $"{noInvoiceCount} faktura vart inte processad, taket för konvertering nådd.";
				}
				db.SaveChanges();
			}
		}

		/// <summary>
		/// Queries the file view for rows whose Doc_index_2 equals the voucher number, then keeps
		/// only suffixes IsSupportedFileFormat accepts and drops files titled Faktura.html.
		/// </summary>
		private IEnumerable<InvoiceImage> FindInvoiceFiles(string voucherNo)
		{
			var fileQuery = new SearchCriteriaProperties()
			{
				ColumnName = "Doc_index_2",
				FromValue = voucherNo,
				ToValue = voucherNo,
				RestrictionType = "="
			};

			var invoicesImages = XSerialization
				.Deserialize<InvoiceImage>(AgressoAPI.GetViewDataAsXML(Config.AGRESSO_INVOICEFILE_VIEW, new SearchCriteriaProperties[] { fileQuery })
				.Root.Elements("AgressoQE").ToList())
				.Where(invoiceImage => IsSupportedFileFormat(invoiceImage.File_suffix) && invoiceImage.Title != "Faktura.html")
				.ToList();

			Log.Write($"Invoice images found for {voucherNo}: {invoicesImages.Count()}", LOGGER_FILENAME, true, true);

			return invoicesImages;
		}

		/// <summary>
		/// Downloads each file's document and merges them into one byte array through PdfMerger.
		/// Returns null with the flag false when there are no files, and null with the flag true
		/// when merging throws, including when the conversion quota is used up, so callers can tell
		/// no document from try again later.
		/// </summary>
		private byte[] GetInvoiceFileBytes(IEnumerable<InvoiceImage> invoices, out bool hasUnproccessedInvoices)
		{
			hasUnproccessedInvoices = false;

			if (!invoices.Any())
				return null;

			Dictionary<InvoiceImage, DocumentRevision> lstInvoicesImages = new Dictionary<InvoiceImage, DocumentRevision>();

			// OrderBy on a bool puts false first and is stable, so LEVBILAGA files go after every
			// other file and each group keeps its incoming order.
			foreach (var invoicesImage in invoices.OrderBy(x => x.Doc_type == "LEVBILAGA"))
			{
				DocumentRevision doc = AgressoAPI.GetDocument(invoicesImage.Doc_guid, invoicesImage.Doc_type);

				// A file whose document cannot be fetched is left out of the merge without
				// flagging the voucher.
				if (doc != null)
				{
					lstInvoicesImages.Add(invoicesImage, doc);
				}
			}

			try
			{
				foreach (var item in lstInvoicesImages)
				{
					// FileContent is base64; the name passed on is File_name plus File_suffix,
					// e.g. scan and tif give scan.tif.
					PdfMerger.AddDocument(Convert.FromBase64String(item.Value.FileContent), $"{item.Key.File_name}.{item.Key.File_suffix}");
				}

				return PdfMerger.MergeDocuments();
			}
			catch (CloudConvertMinutesUsedUpException)
			{
				hasUnproccessedInvoices = true;
				Log.Write("No more convertions on CloudConvert", LOGGER_FILENAME, true, true);
			}
			catch (Exception e)
			{
				Log.Error(e, LOGGER_FILENAME, true, true);
				hasUnproccessedInvoices = true;
			}

			return null;
		}

		/// <summary>
		/// Exact, case-sensitive match on the suffix, so pdf is accepted but PDF is not; any other
		/// value, including null, returns false.
		/// </summary>
		private bool IsSupportedFileFormat(string extension)
		{
			switch (extension)
			{
				case "pdf":
				case "tiff":
				case "jpg":
				case "jpeg":
				case "tif":
				case "png":
				case "cbr":

				//Following filetype are supported by CloudConvert i think.
				case "3fr":
				case "abw":
				case "ai":
				case "arw":
				case "azw":
				case "azw3":
				case "azw4":
				case "bmp":
				case "cbc":
				case "cbz":
				case "cdr":
				case "cgm":
				case "chm":
				case "cr2":
				case "crw":
				case "csv":
				case "dcr":
				case "djvu":
				case "dng":
				case "doc":
				case "docm":
				case "docx":
				case "dot":
				case "dotx":
				case "dps":
				case "dwg":
				case "dxf":
				case "emf":
				case "eps":
				case "epub":
				case "erf":
				case "et":
				case "fb2":
				case "gif":
				case "heic":
				case "htm":
				case "html":
				case "htmlz":
				case "ico":
				case "key":
				case "key.zip":
				case "lit":
				case "lrf":
				case "lwp":
				case "md":
				case "mobi":
				case "mos":
				case "mrw":
				case "nef":
				case "numbers":
				case "numbers.zip":
				case "odd":
				case "odp":
				case "ods":
				case "odt":
				case "orf":
				case "pages":
				case "pages.zip":
				case "pdb":
				case "pef":
				case "pml":
				case "ppm":
				case "pps":
				case "ppsx":
				case "ppt":
				case "pptm":
				case "pptx":
				case "prc":
				case "ps":
				case "psd":
				case "raf":
				case "raw":
				case "rb":
				case "rst":
				case "rtf":
				case "sda":
				case "sdc":
				case "sdw":
				case "sk":
				case "sk1":
				case "snb":
				case "svg":
				case "svgz":
				case "tcr":
				case "tex":
				case "txt":
				case "txtz":
				case "vsd":
				case "webp":
				case "website":
				case "wmf":
				case "wpd":
				case "wps":
				case "x3f":
				case "xcf":
				case "xls":
				case "xlsm":
				case "xlsx":
				case "xps":
				case "zabw":
					return true;
				default:
					return false;
			}
		}

		/// <summary>
		/// Fills bin_invoice for this company's stored invoices that have none. Each one is saved
		/// on its own and sets anyUpdates; when no files are found the null result is saved again
		/// and still counts as an update.
		/// </summary>
		private void FixMissingPDFDocuments()
		{
			if (!fixMissingPDFDocuments)
				return;

			Log.Write("Start import missing document function", LOGGER_FILENAME, true, true);
			// Picks every stored invoice of this company without a document, including ones this
			// same run just stored with null.
			var supplierInvoicesMissingDocArchiveDocs = db.supplierinvoice.Where(x => x.bin_invoice == null && x.int_company == syncConfig.int_company).ToList();

			if (!supplierInvoicesMissingDocArchiveDocs.Any())
			{
				Log.Write("All supplier invoices has a file, aborting import missing documents", LOGGER_FILENAME, true, true);
				return;
			}

			int noInvoiceCount = 0;

			foreach (var supplierInvoice in supplierInvoicesMissingDocArchiveDocs)
			{
				Log.Write($"Start import missing document on {supplierInvoice.int_documentno}", LOGGER_FILENAME, true, true);

				var invoicesImages = FindInvoiceFiles(supplierInvoice.int_documentno.ToString());
				var fileData = GetInvoiceFileBytes(invoicesImages, out bool containsUnprocessedInvoices);

				// Conversion failures leave the row unchanged and are counted; the pass then stays
				// enabled for the next run in this process.
				if (containsUnprocessedInvoices)
				{
					noInvoiceCount++;
					continue;
				}

				supplierInvoice.bin_invoice = fileData;
				supplierInvoice.time_modified = DateTime.Now;

				db.Entry(supplierInvoice).State = EntityState.Modified;

				db.SaveChanges();

				Log.Write($"Updated bin_invoice on {supplierInvoice.int_documentno}", LOGGER_FILENAME, true, true);

				anyUpdates = true;
			}

			// Clearing the static flag turns this pass off for every later run in the same
			// process.
			if (noInvoiceCount == 0)
			{
				fixMissingPDFDocuments = false;
			}
		}

		/// <summary>
		/// Rebuilds documents for vouchers that have tiff files in the view and whose stored
		/// invoice was last modified before a fixed cutoff, saving each one the same way
		/// FixMissingPDFDocuments does.
		/// </summary>
		private void FixTiffPDFDocuments()
		{
			if (!fixTiffPDFDocuments)
				return;

			Log.Write("Start regenerate tiff images", LOGGER_FILENAME, true, true);

			int noInvoiceCount = 0;

			var tiffFileQuery = new SearchCriteriaProperties()
			{
				ColumnName = "File_suffix",
				FromValue = "tiff",
				ToValue = "tiff",
				RestrictionType = "="
			};

			// Distinct voucher numbers of every tiff file in the view.
			IEnumerable<string> voucherNoList = XSerialization.Deserialize<InvoiceImage>(AgressoAPI.GetViewDataAsXML(Config.AGRESSO_INVOICEFILE_VIEW, new SearchCriteriaProperties[] { tiffFileQuery }).Root.Elements("AgressoQE").ToList())
				.Select(x => x.Doc_index_2).Distinct();
	
			Log.Write($"Invoices with tiff images found: {voucherNoList}", LOGGER_FILENAME, true, true);

			DateTime updateDateBefore = new DateTime(2019, 1, 8, 7, 33, 0);
			// Document numbers as strings, so they can be compared with the voucher numbers from
			// the view.
			var relevantDbEntries = db.supplierinvoice.Where(x => x.int_documentno != null && x.time_modified < updateDateBefore).Select(x => x.int_documentno.ToString()).ToList();

			foreach (var voucherNo in voucherNoList)
			{
				if (!relevantDbEntries.Contains(voucherNo))
					continue;

				var invoicesImages = FindInvoiceFiles(voucherNo);
				var fileData = GetInvoiceFileBytes(invoicesImages, out bool containsUnprocessedInvoices);

				if (containsUnprocessedInvoices)
				{
					noInvoiceCount++;
					continue;
				}
					
				// The voucher passed the Contains check against int_documentno strings, so it
				// parses as a number here.
				int documentNo = Convert.ToInt32(voucherNo);
				var supplierInvoice = db.supplierinvoice.FirstOrDefault(x => x.int_documentno == documentNo);

				if (supplierInvoice == null)
				{
					Log.Write($"Loading supplierinvoice on int_documentno == {documentNo} failed", LOGGER_FILENAME, true, true);
					continue;
				}

				supplierInvoice.bin_invoice = fileData;
				supplierInvoice.time_modified = DateTime.Now;
				
				db.Entry(supplierInvoice).State = EntityState.Modified;

				db.SaveChanges();

				Log.Write($"Updated bin_invoice on {supplierInvoice.int_documentno}", LOGGER_FILENAME, true, true);

				anyUpdates = true;
			}

			// Same rule as the missing-document pass: any conversion failure keeps the pass on.
			if (noInvoiceCount == 0)
			{
				fixTiffPDFDocuments = false;
			}
		}

		/// <summary>
		/// Only the connection is closed; the context itself is kept and not disposed here.
		/// </summary>
		private void CloseConnection()
		{
			if (db.Database.Connection.State == ConnectionState.Open)
				db.Database.Connection.Close();
		}

		/// <summary>
		/// Creates a fresh instance per call, so anyUpdates, anySkipped and the loaded lists start
		/// empty, while the static repair flags carry over from earlier calls.
		/// </summary>
		public static void Run(string dsn, external_sync_config syncConfig)
		{
			Invoice ExternalInvoice = new Invoice(dsn, syncConfig);
			ExternalInvoice.Run();
		}
	}
}
