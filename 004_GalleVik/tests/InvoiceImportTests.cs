/*
 * Runs Import.Invoice against an in-memory Effort database and a local listener. The listener
 * answers as the ERP's invoice-line view, its file view, its DocArchive, and the CloudConvert
 * account endpoint. Run stores a config row, builds the job, and replaces the job's private _db
 * with the test's context by reflection, so the job's writes and its updates to the config are
 * visible through the same objects. Three cases are covered: a normal run that merges the archived
 * PDFs, a run in which a file needing conversion finds no CloudConvert minutes left, and the
 * static switch that fills in files for invoices already stored.
 */
using System;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Xml.Linq;
using iTextSharp.text;
using iTextSharp.text.pdf;
using JalraTor.EntityFramework;
using Xunit;

namespace GalleVik.Tests
{
    /// <summary>
    /// The supplier-invoice import on an in-memory database (handed to the job in place of its
    /// own connection) against a local listener for the ERP's QueryEngine and DocArchive.
    /// </summary>
    [Collection("ERP clients")]
    public class InvoiceImportTests
    {
        // Effort hooks into EF's configuration when it first loads, which must come before EF's first use here.
        static InvoiceImportTests() => System.Runtime.CompilerServices.RuntimeHelpers.RunClassConstructor(typeof(Effort.DbConnectionFactory).TypeHandle);

        static readonly XNamespace Q = SoapListener.QueryNs;

        /// <summary>
        /// Builds a one-page PDF holding the given text. CheckOut passes the requested DocId here,
        /// so each merged page can be traced back to its archive document.
        /// </summary>
        static byte[] Pdf(string text)
        {
            using (var stream = new MemoryStream())
            {
                var document = new Document();
                PdfWriter.GetInstance(document, stream);
                document.Open();
                document.Add(new Paragraph(text));
                document.Close();
                return stream.ToArray();
            }
        }

        /// <summary>
        /// {0} is filled with the work order's id by string.Format. Voucher 300123 has two lines:
        /// 1000 on 4010, and 250 on 4020 whose dim_4 of 999999 names no work order. Voucher 300124
        /// has a single line of 90.
        /// </summary>
        const string Lines =
              "<AgressoQE><voucher_no>300123</voucher_no><apar_id>200</apar_id><ext_inv_ref>F-77</ext_inv_ref><account>4010</account><amount>1000</amount><dim_4>{0}</dim_4>"
            + "<arrival_date>2024-03-01T00:00:00</arrival_date><due_date>2024-03-31T00:00:00</due_date><voucher_date>2024-03-02T00:00:00</voucher_date><last_update>2024-03-05T00:00:00</last_update><trans_date>2024-03-02T00:00:00</trans_date></AgressoQE>"
            + "<AgressoQE><voucher_no>300123</voucher_no><apar_id>200</apar_id><ext_inv_ref>F-77</ext_inv_ref><account>4020</account><amount>250</amount><dim_4>999999</dim_4>"
            + "<arrival_date>2024-03-01T00:00:00</arrival_date><due_date>2024-03-31T00:00:00</due_date><voucher_date>2024-03-02T00:00:00</voucher_date><last_update>2024-03-05T00:00:00</last_update><trans_date>2024-03-02T00:00:00</trans_date></AgressoQE>"
            + "<AgressoQE><voucher_no>300124</voucher_no><apar_id>200</apar_id><ext_inv_ref>F-78</ext_inv_ref><account>3010</account><amount>90</amount><dim_4>{0}</dim_4>"
            + "<arrival_date>2024-03-01T00:00:00</arrival_date><due_date>2024-03-31T00:00:00</due_date><voucher_date>2024-03-02T00:00:00</voucher_date><last_update>2024-03-05T00:00:00</last_update><trans_date>2024-03-02T00:00:00</trans_date></AgressoQE>";

        /// <summary>
        /// All three files belong to voucher 300123: an attachment PDF, an invoice PDF and an
        /// invoice in HTML. The attachment is listed first.
        /// </summary>
        const string Files =
              "<AgressoQE><doc_index_2>300123</doc_index_2><doc_type>LEVBILAGA</doc_type><doc_guid>g-bilaga</doc_guid><file_name>bilaga</file_name><file_suffix>pdf</file_suffix><title>Bilaga</title></AgressoQE>"
            + "<AgressoQE><doc_index_2>300123</doc_index_2><doc_type>LEVFAKTURA</doc_type><doc_guid>g-faktura</doc_guid><file_name>faktura</file_name><file_suffix>pdf</file_suffix><title>Faktura</title></AgressoQE>"
            + "<AgressoQE><doc_index_2>300123</doc_index_2><doc_type>LEVFAKTURA</doc_type><doc_guid>g-html</doc_guid><file_name>Faktura</file_name><file_suffix>html</file_suffix><title>Faktura.html</title></AgressoQE>";

        // Answers the ERP views and archive for the given rows and files (filtered on the voucher),
        // and the CloudConvert account with no minutes left.
        static SoapListener Erp(string rows, string files) => new SoapListener((op, call) =>
        {
            switch (op)
            {
                // Template id 1 is the lines view and 2 the files view, and the run request below
                // uses the id to choose its answer.
                case "GetTemplateList": return "<TemplateHeaderList><TemplateHeader><TemplateId>1</TemplateId><Name>Levfakturor</Name></TemplateHeader><TemplateHeader><TemplateId>2</TemplateId><Name>Fakturafiler</Name></TemplateHeader></TemplateHeaderList>";
                case "GetSearchCriteria": return "<SearchCriteriaPropertiesList><SearchCriteriaProperties><ColumnName>doc_index_2</ColumnName><RestrictionType /><FromValue /><ToValue /></SearchCriteriaProperties></SearchCriteriaPropertiesList>";
                case "GetTemplateResultOptions": return "<RemoveHiddenColumns>false</RemoveHiddenColumns>";
                case "GetTemplateResultAsXML":
                    XElement input = call.Element(Q + "input");
                    // GetSearchCriteria offers only doc_index_2, so each run request carries
                    // exactly one FromValue. Single relies on that, even for the lines view, which
                    // ignores the value.
                    string voucher = input.Descendants(Q + "FromValue").Single().Value;
                    // The files view returns only the rows whose doc_index_2 equals the requested
                    // voucher.
                    string result = input.Element(Q + "TemplateId").Value == "1" ? rows : string.Concat(XElement.Parse("<r>" + files + "</r>").Elements().Where(x => x.Element("doc_index_2").Value == voucher));
                    return "<TemplateResult>" + new XText("<Agresso>" + result + "</Agresso>") + "</TemplateResult>";
                case "CheckOut":
                    // Returns a base64 PDF whose text is the requested DocId.
                    return "<Revision><FileContent>" + Convert.ToBase64String(Pdf(call.Descendants().First(x => x.Name.LocalName == "DocId").Value)) + "</FileContent></Revision>";
                case "CancelCheckOut": return "";
                // A plain HTTP call with no SOAPAction. An account with zero minutes stops any
                // conversion.
                case "/cloudconvert/user": return "{\"minutes\": 0}";
            }
            throw new InvalidOperationException(op);
        });

        static external_sync_config Run(Entities db, SoapListener erp)
        {
            // Parameter 1 is the ERP address, 5 and 6 are the lines and files views, and 9 is the
            // CloudConvert base. Parameter 9 is the ERP address with "service.svc" swapped for
            // "cloudconvert", so the API sits on the same listener. Parameter 10 is the key, which
            // appears later as "apikey=nyckel".
            var config = new external_sync_config { int_company = 7, int_resourcetype = (int)ResourceType.InvoiceImport, str_parameter1 = erp.Url, str_parameter5 = "Levfakturor", str_parameter6 = "Fakturafiler", str_parameter9 = erp.Url.Replace("service.svc", "cloudconvert"), str_parameter10 = "nyckel" };
            db.external_sync_config.Add(config);
            // The config lives in the test's context, so the str_syncerror and time_sync that the
            // job sets can be read from the returned object.
            db.SaveChanges();

            var job = new Import.Invoice("dsn", config);
            // Replaces the context the job built from "dsn" with the in-memory one before the job
            // runs.
            typeof(Import.Invoice).GetField("_db", BindingFlags.NonPublic | BindingFlags.Instance).SetValue(job, db);
            job.Run();
            return config;
        }

        [Fact]
        public void InvoiceImport_stores_each_new_voucher_with_its_work_order_lines_and_the_archived_files_merged_into_one_pdf()
        {
            using (var db = new Entities(Effort.DbConnectionFactory.CreateTransient()))
            {
                var order = new workorder { str_project = "P-9", int_project0 = 1, int_project1 = 2, int_project2 = 3 };
                db.workorder.Add(order);
                // Its number matches the lines' apar_id, and its '&' must carry over unchanged
                // into the stored invoice.
                db.imported_supplier.Add(new imported_supplier { str_number = "200", str_name = "Rör & Son AB" });
                db.SaveChanges();

                using (var erp = Erp(string.Format(Lines, order.id), Files))
                {
                    Assert.Null(Run(db, erp).str_syncerror);
                    var checkedOut = erp.Calls.Where(x => x.Name.LocalName == "CheckOut").Select(x => x.Descendants().First(y => y.Name.LocalName == "DocId").Value);
                    // The invoice PDF is checked out before the attachment, although the view
                    // lists the attachment first, and the HTML file is never checked out.
                    Assert.Equal(new[] { "g-faktura", "g-bilaga" }, checkedOut);
                }

                var invoice = db.supplierinvoice.Single();
                // The total of 1250 is 1000 + 250 from voucher 300123's two lines, and only one
                // invoice is stored from the three view lines.
                Assert.Equal((300123, 7, "F-77", "200", "Rör & Son AB", 1250m, "F"), (invoice.int_documentno.Value, invoice.int_company.Value, invoice.str_invoice_number, invoice.str_supplier_number, invoice.str_supplier_name, invoice.dec_total.Value, invoice.str_type_of_invoice));
                var pdf = new PdfReader(invoice.bin_invoice);
                // Two pages: one from each checked-out PDF, merged into bin_invoice.
                Assert.Equal(2, pdf.NumberOfPages);
                // Page 1 holds the invoice's DocId, so the invoice PDF comes first in the merge.
                Assert.Contains("g-faktura", System.Text.Encoding.ASCII.GetString(pdf.GetPageContent(1)));
                var line = db.supplierinvoice_line.Single();
                // Only the 4010 line is stored, with line number 1 and the work order's project;
                // the 4020 line whose dim_4 matches no order is left out.
                Assert.Equal((invoice.id, 1, "4010", 1000m, order.id, "P-9", ""), (line.int_supplierinvoice.Value, line.int_lineno.Value, line.str_account_number, line.dec_amount.Value, line.int_workorder.Value, line.str_project, line.str_invoicetext));
            }
        }

        [Fact]
        public void InvoiceImport_leaves_out_a_voucher_whose_file_needs_conversion_when_no_CloudConvert_minutes_are_left()
        {
            using (var db = new Entities(Effort.DbConnectionFactory.CreateTransient()))
            {
                var order = new workorder { str_project = "P-9" };
                db.workorder.Add(order);
                db.SaveChanges();
                // The voucher's only file is a .docx, which needs conversion before it can join a
                // PDF.
                string files = "<AgressoQE><doc_index_2>300123</doc_index_2><doc_type>LEVFAKTURA</doc_type><doc_guid>g-docx</doc_guid><file_name>offert</file_name><file_suffix>docx</file_suffix><title>Offert</title></AgressoQE>";

                using (var erp = Erp(string.Format(Lines, order.id), files))
                {
                    // One voucher was left out, so the run ends with this error rather than null.
                    Assert.Equal("1 faktura vart inte processad, taket för konvertering nådd.", Run(db, erp).str_syncerror);
                    // The only plain HTTP call is the account check, carrying the key in its body;
                    // no conversion is requested.
                    Assert.Equal("apikey=nyckel", erp.Calls.Single(x => x.Name == "http").Value);
                }

                // Neither voucher is stored: 300123 because its file could not be converted, and
                // 300124 has no files at all.
                Assert.Empty(db.supplierinvoice);
                Assert.Empty(db.supplierinvoice_line);
            }
        }

        [Fact]
        public void InvoiceImport_files_only_this_companys_stored_invoices_that_lack_a_file_and_keeps_its_sync_time_while_a_voucher_is_left_out()
        {
            using (var db = new Entities(Effort.DbConnectionFactory.CreateTransient()))
            {
                var order = new workorder { str_project = "P-9" };
                db.workorder.Add(order);
                // Both stored invoices lack bin_invoice; one belongs to company 7, which the job
                // runs for, and the other to company 8.
                var own = db.supplierinvoice.Add(new supplierinvoice { int_company = 7, int_documentno = 300120 });
                var other = db.supplierinvoice.Add(new supplierinvoice { int_company = 8, int_documentno = 300121 });
                db.SaveChanges();
                // A private static switch, set by reflection, turns on the pass that gives stored
                // invoices their missing file.
                typeof(Import.Invoice).GetField("fixMissingPDFDocuments", BindingFlags.NonPublic | BindingFlags.Static).SetValue(null, true);
                // Besides the .docx that cannot be converted, the files view lists a PDF for each
                // of the two stored invoices.
                string files = "<AgressoQE><doc_index_2>300123</doc_index_2><doc_type>LEVFAKTURA</doc_type><doc_guid>g-docx</doc_guid><file_name>offert</file_name><file_suffix>docx</file_suffix><title>Offert</title></AgressoQE>"
                             + "<AgressoQE><doc_index_2>300120</doc_index_2><doc_type>LEVFAKTURA</doc_type><doc_guid>g-120</doc_guid><file_name>faktura</file_name><file_suffix>pdf</file_suffix><title>Faktura</title></AgressoQE>"
                             + "<AgressoQE><doc_index_2>300121</doc_index_2><doc_type>LEVFAKTURA</doc_type><doc_guid>g-121</doc_guid><file_name>faktura</file_name><file_suffix>pdf</file_suffix><title>Faktura</title></AgressoQE>";

                using (var erp = Erp(string.Format(Lines, order.id), files))
                    Assert.Null(Run(db, erp).time_sync);

                // Only this company's invoice is filled; company 8's has a matching file in the
                // view but is left without one.
                Assert.NotNull(own.bin_invoice);
                Assert.Null(other.bin_invoice);
            }
        }
    }
}
