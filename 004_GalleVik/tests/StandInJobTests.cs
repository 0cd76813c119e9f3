/*
 * Runs each ResourceType job through SyncHandler.Run against the shared SQL Server database, then
 * reads the stored rows or written files back. xUnit builds a new instance for each test, so every
 * test gets a random company number, a fresh temp folder and the sv-SE culture, and Dispose undoes
 * the culture and the folder. Run stores the config, hands a freshly loaded copy to SyncHandler,
 * then rereads it untracked to require no error and a sync time. Import tests serve their rows
 * through one view named "Vy". Export tests queue external_sync rows whose str_data the jobs turn
 * into tab-separated or XML files in the folder.
 */
using System;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text;
using System.Threading;
using System.Xml.Linq;
using JalraTor.EntityFramework;
using Xunit;
using static JalraTor.EntityFramework.Tests.StandIn;

namespace GalleVik.Tests
{
    /// <summary>
    /// The jobs through GalleVik.SyncHandler as the program's dispatcher calls them, on the SQL
    /// Server stand-in (stubs/SqlServer/standin.sh starts it; STANDIN_DSN overrides where it
    /// listens) and a local listener for the ERP's SOAP services. Each test keeps to its own
    /// company, since the database is shared; the program runs with the sv-SE culture.
    /// </summary>
    [Collection("ERP clients")]
    public class StandInJobTests : IDisposable
    {
        // Effort hooks into EF's configuration when it first loads, which must come before EF's first use here.
        static StandInJobTests() => System.Runtime.CompilerServices.RuntimeHelpers.RunClassConstructor(typeof(Effort.DbConnectionFactory).TypeHandle);

        /// <summary>
        /// The order and voucher files use these namespaces, with the shared library elements such
        /// as OrderNo, Period and Account in Lib.
        /// </summary>
        static readonly XNamespace Lib = "http://services.agresso.com/schema/ABWSchemaLib/2011/11/14";
        static readonly XNamespace Ord = "http://services.agresso.com/schema/ABWOrder/2011/11/14";
        static readonly XNamespace Trn = "http://services.agresso.com/schema/ABWTransaction/2011/11/14";

        /// <summary>
        /// Random.Next excludes its upper bound, so the company number always has six digits. That
        /// keeps each test's rows apart in the shared database and lets tests build keys such as
        /// "MA-" plus the company.
        /// </summary>
        readonly int company = new Random().Next(100000, 900000);
        readonly string folder = Path.Combine(Path.GetTempPath(), "gallevik-" + Guid.NewGuid().ToString("N"));
        /// <summary>
        /// Captured by the field initializer, which runs before the constructor body replaces the
        /// culture, so Dispose can put the original back.
        /// </summary>
        readonly CultureInfo culture = Thread.CurrentThread.CurrentCulture;

        /// <summary>
        /// sv-SE uses a comma as its decimal separator, which is why queued data below writes
        /// amounts such as "12,50" and "2,5".
        /// </summary>
        public StandInJobTests() => Thread.CurrentThread.CurrentCulture = new CultureInfo("sv-SE");

        public void Dispose()
        {
            Thread.CurrentThread.CurrentCulture = culture;
            if (Directory.Exists(folder)) Directory.Delete(folder, true);
        }

        // Answers the QueryEngine calls for one view whose rows are the given XML.
        static SoapListener View(string name, string rows) => new SoapListener((op, call) =>
        {
            switch (op)
            {
                // Only the given name is listed, so a job asking for any other view fails to find
                // it.
                case "GetTemplateList": return $"<TemplateHeaderList><TemplateHeader><TemplateId>3</TemplateId><Name>{name}</Name></TemplateHeader></TemplateHeaderList>";
                // No view criteria, so the run request carries no filter.
                case "GetSearchCriteria": return "<SearchCriteriaPropertiesList />";
                case "GetTemplateResultOptions": return "<RemoveHiddenColumns>false</RemoveHiddenColumns>";
                case "GetTemplateResultAsXML": return "<TemplateResult>" + new XText("<Agresso>" + rows + "</Agresso>") + "</TemplateResult>";
            }
            throw new InvalidOperationException(op);
        });

        /// <summary>
        /// Each row is saved in its own short-lived context, and the returned object carries the
        /// key the database generated on SaveChanges.
        /// </summary>
        static T Add<T>(T row) where T : class
        {
            using (var db = Entities.ConnectToSqlServer(Dsn))
            {
                db.Set<T>().Add(row);
                db.SaveChanges();
            }
            return row;
        }

        static external_sync_config Run(external_sync_config config)
        {
            Add(config);
            using (var db = Entities.ConnectToSqlServer(Dsn))
            {
                // The job gets a config loaded from the table, as it would from the dispatcher,
                // rather than the object the test built.
                SyncHandler.Run(Dsn, db.external_sync_config.Single(x => x.id == config.id));
                // AsNoTracking forces a read from the database instead of returning an instance
                // the context already tracks, so the values checked are the ones the job saved.
                var stored = db.external_sync_config.AsNoTracking().Single(x => x.id == config.id);
                // A failing run reports the stored error text as the assertion message.
                Assert.True(stored.str_syncerror == null, stored.str_syncerror);
                Assert.NotNull(stored.time_sync);
                return stored;
            }
        }

        /// <summary>
        /// Reread untracked so a time_completed set by the job shows up.
        /// </summary>
        static external_sync Queued(int id)
        {
            using (var db = Entities.ConnectToSqlServer(Dsn))
                return db.external_sync.AsNoTracking().Single(x => x.id == id);
        }

        // Runs one import job of this test's company on the rows of its view.
        external_sync_config Import(ResourceType job, string rows, Action<external_sync_config> settings = null)
        {
            using (var erp = View("Vy", rows))
            {
                // Status 1 is the default here; a test that needs another status changes it
                // through settings.
                var config = new external_sync_config { int_company = company, int_resourcetype = (int)job, int_status = 1, str_parameter1 = erp.Url, str_parameter5 = "Vy" };
                settings?.Invoke(config);
                return Run(config);
            }
        }

        [Fact]
        public void ArticleImport_adds_new_view_rows_and_updates_changed_ones_for_the_company()
        {
            // An existing article under the company that the import must update rather than
            // duplicate.
            Add(new imported_article { int_company = company, str_no = "SK-10", str_name = "Skruv" });

            Import(ResourceType.ArticleImport,
                  "<AgressoQE><article>SK-10</article><art_descr>Skruv M10</art_descr><unit_price>1.5</unit_price><last_update>2024-01-01T00:00:00</last_update></AgressoQE>"
                + "<AgressoQE><article>MU-10</article><art_descr>Mutter M10</art_descr><unit_price>0.456</unit_price><last_update>2024-01-01T00:00:00</last_update></AgressoQE>");

            using (var db = Entities.ConnectToSqlServer(Dsn))
            {
                var articles = db.imported_article.Where(x => x.int_company == company).OrderBy(x => x.str_no).ToList();
                // MU-10's price of 0.456 is stored as 0.46, and SK-10's name changes to the view's
                // "Skruv M10".
                Assert.Equal(new[] { ("MU-10", "Mutter M10", (decimal?)0.46m), ("SK-10", "Skruv M10", 1.5m) }, articles.Select(x => (x.str_no, x.str_name, x.dec_pricebuy)));
            }
        }

        [Fact]
        public void CustomerImport_adds_customers_and_skips_one_whose_address_is_too_long()
        {
            // The first address must be stored with its double space and line break collapsed to
            // single spaces. The second address, 50 characters long, is skipped without failing
            // the run.
            Import(ResourceType.CustomerImport,
                  "<AgressoQE><apar_id>100</apar_id><apar_name>Bygg AB</apar_name><address>Storgatan  1\n Box 4</address><place>Umeå</place><motpart>Stor</motpart><last_update>2024-01-01T00:00:00</last_update></AgressoQE>"
                + $"<AgressoQE><apar_id>101</apar_id><apar_name>Lång AB</apar_name><address>{new string('x', 50)}</address><last_update>2024-01-01T00:00:00</last_update></AgressoQE>");

            using (var db = Entities.ConnectToSqlServer(Dsn))
            {
                var customer = db.imported_customer.Single(x => x.int_company == company);
                // apar_name lands in str_assigner, and motpart in str_customer_category.
                Assert.Equal(("100", "Bygg AB", "Storgatan 1 Box 4", "Umeå", "Stor"), (customer.str_no, customer.str_assigner, customer.str_invoice_address1, customer.str_invoice_city, customer.str_customer_category));
            }
        }

        [Fact]
        public void PriceImport_stores_the_sales_price_of_each_article_rounded_to_two_decimals()
        {
            // 19.999 rounds up to 20.00.
            Import(ResourceType.PriceImport, "<AgressoQE><article>SK-10</article><sales_amt>19.999</sales_amt><last_update>2024-01-01T00:00:00</last_update></AgressoQE>");

            using (var db = Entities.ConnectToSqlServer(Dsn))
            {
                var price = db.imported_price.Single(x => x.int_company == company);
                Assert.Equal(("SK-10", (decimal?)20.00m), (price.str_no, price.dec_price));
            }
        }

        [Fact]
        public void SupplierImport_with_status_2_replaces_the_companys_suppliers_with_the_view()
        {
            // A supplier that the view does not list, which status 2 must remove.
            Add(new imported_supplier { int_company = company, str_number = "OLD", str_name = "Borta AB" });

            // The row text passes through XText in View, so the stored name reads "Rör & Son". The
            // two addresses must be stored with the space after the comma removed.
            Import(ResourceType.SupplierImport,
                "<AgressoQE><apar_id>200</apar_id><apar_name>Rör &amp; Son</apar_name><address>Box 12</address><e_mail>a@ror.se, b@ror.se</e_mail><last_update>2024-01-01T00:00:00</last_update></AgressoQE>",
                c => c.int_status = 2);

            using (var db = Entities.ConnectToSqlServer(Dsn))
            {
                var supplier = db.imported_supplier.Single(x => x.int_company == company);
                Assert.Equal(("200", "Rör & Son", "a@ror.se,b@ror.se"), (supplier.str_number, supplier.str_name, supplier.str_email));
            }
        }

        [Fact]
        public void SupplierImport_stores_a_supplier_without_an_e_mail_and_those_after_it()
        {
            // The supplier without an e_mail comes first, so a failure on it would also lose the
            // one after it.
            Import(ResourceType.SupplierImport,
                  "<AgressoQE><apar_id>201</apar_id><apar_name>Utan AB</apar_name><address>Box 1</address><last_update>2024-01-01T00:00:00</last_update></AgressoQE>"
                + "<AgressoQE><apar_id>202</apar_id><apar_name>Med AB</apar_name><address>Box 2</address><e_mail>a@med.se</e_mail><last_update>2024-01-01T00:00:00</last_update></AgressoQE>");

            // A missing e_mail is stored as an empty string, not null.
            using (var db = Entities.ConnectToSqlServer(Dsn))
                Assert.Equal(new[] { ("201", ""), ("202", "a@med.se") }, db.imported_supplier.Where(x => x.int_company == company).OrderBy(x => x.str_number).ToList().Select(x => (x.str_number, x.str_email)));
        }

        [Fact]
        public void ProjectImport_stores_the_view_projects_for_the_company()
        {
            Import(ResourceType.ProjectImport, "<AgressoQE><dim_value>4711</dim_value><description>Skolan</description><customer>100</customer><period_from>202401</period_from><last_update>2024-01-01T00:00:00</last_update></AgressoQE>");

            using (var db = Entities.ConnectToSqlServer(Dsn))
            {
                var project = db.imported_project.Single(x => x.int_company == company);
                Assert.Equal(("4711", "Skolan", "100", "202401"), (project.str_code_of_project, project.str_name, project.str_customer_number, project.str_date_of_beginning));
            }
        }

        [Fact]
        public void MelroroArticleImport_creates_articles_with_their_units_and_links_them_to_the_company()
        {
            // Articles and units are queried below without a company, so both names include the
            // company number to stay unique in the shared database.
            string no = "MA-" + company, unit = "U" + company;

            Import(ResourceType.MelroroArticleImport, $"<AgressoQE><article>{no}</article><art_descr>Kabel</art_descr><unit_code>{unit}</unit_code><unit_price>12.5</unit_price><purch_amt>20</purch_amt></AgressoQE>");

            using (var db = Entities.ConnectToSqlServer(Dsn))
            {
                var article = db.article.Single(x => x.str_no == no);
                Assert.Equal(("Kabel", (decimal?)12.5m, (decimal?)20m), (article.str_name, article.dec_pricebuy, article.dec_price));
                // The unit code becomes an object_value row, and its int_no is the article's
                // int_unit.
                Assert.Equal(article.int_unit, db.object_value.Single(x => x.str_name == unit).int_no);
                // The link row ties the company's imported article number to the created article.
                Assert.Equal(article.id, db.article_imported_link.Single(x => x.int_company == company && x.str_imported_articleno == no).int_article);
            }
        }

        [Fact]
        public void MelroroProjectImport_creates_a_project_numbered_from_the_dimension_with_the_default_customers_details()
        {
            // The customer that str_parameter10 names as the default, whose name and city the new
            // project copies.
            Add(new imported_customer { int_company = company, str_no = "K" + company, str_assigner = "Bygg AB", str_invoice_city = "Umeå" });

            Import(ResourceType.MelroroProjectImport, $"<AgressoQE><dim_value>55{company}</dim_value><description>Skolan</description><period_from>202401</period_from></AgressoQE>",
                c => { c.str_parameter6 = "3"; c.str_parameter10 = "K" + company; });

            using (var db = Entities.ConnectToSqlServer(Dsn))
            {
                string dimension = "55" + company;
                // Read whole: a filtered select of this wide table is a statement the stand-in cannot take yet.
                var project = db.project.AsNoTracking().ToList().Single(x => x.str_project == dimension);
                // The dimension is split after its first two digits: for company 123456,
                // "55123456" gives int_project1 55 and int_project2 123456. The office is 3 from
                // str_parameter6, and time_start is the first day of period_from's month.
                Assert.Equal((55, company, "Skolan", 3, "K" + company, "Bygg AB", "Umeå", new DateTime(2024, 1, 1)),
                    (project.int_project1.Value, project.int_project2.Value, project.str_workingsite, project.int_office.Value, project.str_no, project.str_assigner, project.str_invoice_city, project.time_start.Value));
            }
        }

        [Fact]
        public void SyncId_numbers_the_preinvoice_and_queues_its_work_order_which_the_export_writes_as_a_tab_separated_file()
        {
            // The order has no manager: the queued data holds an empty element for it, and the
            // file names the configured user instead.
            var preinvoice = Add(new preinvoice { str_assigner = "Bygg AB" });
            var order = Add(new workorderview
            {
                int_company = company, int_preinvoice = preinvoice.id, str_no = "K" + company, str_workingsite = "Storgatan 1",
                int_status = 1, int_custom2 = 88000, int_custom3 = 101, int_custom5 = 7, str_project = "P-9",
                time_created = new DateTime(2024, 5, 20), time_modified = new DateTime(2024, 6, 1, 8, 30, 0),
            });
            // Its category "Stor" is expected in the file's dim6 column.
            Add(new imported_customer { int_company = company, str_no = "K" + company, str_customer_category = "Stor" });

            // The view maps a description made of a prefix and the preinvoice id to the invoice
            // number, which must be written to the preinvoice.
            using (var erp = View("Fakturanummer", $"<AgressoQE><description>Melroro:{preinvoice.id}</description><ext_inv_ref>5001</ext_inv_ref></AgressoQE>"))
                Run(new external_sync_config { int_company = company, int_resourcetype = (int)ResourceType.SyncId, str_parameter1 = erp.Url, str_parameter5 = "Fakturanummer" });

            external_sync queued;
            using (var db = Entities.ConnectToSqlServer(Dsn))
            {
                Assert.Equal(5001, db.preinvoice.Single(x => x.id == preinvoice.id).int_documentno);
                queued = db.external_sync.AsNoTracking().Single(x => x.int_company == company);
                // The queued row has object type 7 and task 1, and its writeback id is the work
                // order's id.
                Assert.Equal((7, 1, order.id.ToString()), (queued.int_objecttype.Value, queued.int_task.Value, queued.int_writebackid));
            }

            // Parameter 1 is the client, 2 the status and 3 the user. Parameter 4 is the output
            // folder, 5 the period_to value and 6 the file name prefix.
            Run(new external_sync_config { int_company = company, int_resourcetype = (int)ResourceType.Export, str_parameter1 = "EN", str_parameter2 = "N", str_parameter3 = "system", str_parameter4 = folder, str_parameter5 = "209912", str_parameter6 = "AO" });

            // Read back as Windows-1252, under the prefix plus the work order id.
            string[] lines = File.ReadAllLines(Path.Combine(folder, $"AO_{order.id}.txt"), Encoding.GetEncoding(1252));
            Assert.Equal("client\tdescription\tdim_value\tlast_update\tperiod_from\tperiod_to\tstatus\tuser_id\tdim1\tdim2\tdim5\tdim6\tdim7\tcustomer_number", lines[0]);
            // int_custom5, int_custom2 and int_custom3 fill dim1, dim2 and dim5, with the customer
            // category and project in dim6 and dim7. last_update is time_modified as yyyy-MM-dd
            // HH:mm:ss.
            Assert.Equal(new[] { "EN", "Storgatan 1", order.id.ToString(), "2024-06-01 08:30:00", "202404", "209912", "N", "system", "7", "88000", "101", "Stor", "P-9", "K" + company }, lines[1].Split('\t'));
            // The export marks the queued row done by setting time_completed.
            Assert.NotNull(Queued(queued.id).time_completed);
        }

        [Fact]
        public void Export_writes_a_queued_preinvoice_as_an_order_document_with_a_product_and_a_text_line()
        {
            var preinvoice = Add(new preinvoice { str_assigner = "Bygg AB" });
            // An article row of type A and a text row of type T; the amounts use sv-SE comma
            // decimals.
            string data = $"<str_no>K{company}</str_no><str_assigner>Bygg AB</str_assigner><int_manager>0</int_manager><int_buildservice>0</int_buildservice><int_office>1</int_office><time_date>2024-05-15</time_date>"
                        + "<row><str_type_of_row>A</str_type_of_row><str_name>Skruv</str_name><str_imported_articleno>SK-10</str_imported_articleno><dec_quantity>2</dec_quantity><str_unit>ST</str_unit><dec_price>12,50</dec_price><dec_pricesum>25,00</dec_pricesum></row>"
                        + "<row><str_type_of_row>T</str_type_of_row><str_name>Montage enligt offert</str_name></row>";
            // Object type 2 queues a preinvoice, identified by its id in int_writebackid.
            var queued = Add(new external_sync { int_company = company, int_objecttype = 2, int_task = 1, int_writebackid = preinvoice.id.ToString(), str_data = data, time_created = DateTime.Now });

            Run(new external_sync_config
            {
                int_company = company, int_resourcetype = (int)ResourceType.Export, str_parameter1 = "EN", str_parameter2 = "N", str_parameter4 = folder,
                str_parameter7 = "OB='Arbete'", str_parameter9 = "'LG04_'yyMMdd'##'", str_parameter10 = "42", str_parameter17 = "SO", str_parameter18 = "saljare", str_parameter19 = "SO",
            });

            XElement o = XDocument.Load(Directory.GetFiles(folder, "LG04_*.xml").Single()).Root.Element(Ord + "Order");
            // The order number is 80100000 plus the preinvoice id: id 5 gives 80100005.
            Assert.Equal((80100000 + preinvoice.id).ToString(), o.Element(Lib + "OrderNo").Value);
            // The period is time_date's year and month.
            Assert.Equal("202405", o.Element(Lib + "Period").Value);
            Assert.Equal("Melroro:" + preinvoice.id, o.Element(Ord + "Header").Element(Ord + "ExtOrderId").Value);
            var details = o.Element(Ord + "Details").Elements(Ord + "Detail").ToList();
            // The text row is written with the product code TXT.
            Assert.Equal(new[] { "SK-10", "TXT" }, details.Select(x => x.Element(Ord + "BuyerProductCode").Value));
            Assert.Equal("Montage enligt offert", details[1].Element(Ord + "BuyerProductDescr").Value);
            Assert.Equal("Arbete", details[1].Element(Ord + "DetailInfo").Element(Lib + "ReferenceCode").Element(Lib + "Value").Value);
            // 25 is 2 × 12,50, parsed invariantly because the file writes a '.' even under sv-SE.
            Assert.Equal(25m, decimal.Parse(o.Element(Ord + "Summary").Element(Lib + "TotalExclTax").Value, CultureInfo.InvariantCulture));
            Assert.NotNull(Queued(queued.id).time_completed);
        }

        [Fact]
        public void Export_writes_a_preinvoice_whose_rows_name_a_work_order_that_is_gone()
        {
            var preinvoice = Add(new preinvoice { str_assigner = "Bygg AB" });
            string data = $"<str_no>K{company}</str_no><str_assigner>Bygg AB</str_assigner><int_manager>0</int_manager><int_buildservice>0</int_buildservice><int_office>1</int_office><time_date>2024-05-15</time_date>"
                        + "<row><str_type_of_row>A</str_type_of_row><str_name>Skruv</str_name><str_imported_articleno>SK-10</str_imported_articleno><int_workorder>-1</int_workorder><dec_quantity>2</dec_quantity><str_unit>ST</str_unit><dec_price>12,50</dec_price><dec_pricesum>25,00</dec_pricesum></row>";
            var queued = Add(new external_sync { int_company = company, int_objecttype = 2, int_task = 1, int_writebackid = preinvoice.id.ToString(), str_data = data, time_created = DateTime.Now });

            Run(new external_sync_config { int_company = company, int_resourcetype = (int)ResourceType.Export, str_parameter1 = "EN", str_parameter2 = "N", str_parameter4 = folder, str_parameter9 = "'LG04_'yyMMdd'##'" });

            XElement o = XDocument.Load(Directory.GetFiles(folder, "LG04_*.xml").Single()).Root.Element(Ord + "Order");
            Assert.Equal("SK-10", o.Element(Ord + "Details").Elements(Ord + "Detail").Single().Element(Ord + "BuyerProductCode").Value);
            Assert.NotNull(Queued(queued.id).time_completed);
        }

        [Fact]
        public void Export_writes_the_preinvoices_included_supplier_invoice_files_beside_the_order_with_their_DS05_index()
        {
            var preinvoice = Add(new preinvoice { str_assigner = "Bygg AB" });
            var included = Add(new supplierinvoice { int_company = company, str_supplier_name = "Rör & Son", str_invoice_number = "F-77", int_documentno = 300123, bin_invoice = new byte[] { 37, 80, 68, 70 } });
            var excluded = Add(new supplierinvoice { int_company = company, str_supplier_name = "Annan", str_invoice_number = "F-78", int_documentno = 300124, bin_invoice = new byte[] { 1 } });
            Add(new supplierinvoice_line { int_supplierinvoice = included.id, int_preinvoice = preinvoice.id });
            // int_exclude 1 keeps this invoice's file out of the export, although its line names
            // the same preinvoice.
            Add(new supplierinvoice_line { int_supplierinvoice = excluded.id, int_preinvoice = preinvoice.id, int_exclude = 1 });
            Add(new external_sync { int_company = company, int_objecttype = 2, int_task = 1, int_writebackid = preinvoice.id.ToString(), time_created = DateTime.Now,
                str_data = $"<str_no>K{company}</str_no><int_manager>0</int_manager><int_buildservice>0</int_buildservice><int_office>1</int_office><row><str_type_of_row>A</str_type_of_row><str_name>Skruv</str_name><dec_pricesum>25</dec_pricesum></row>" });

            Run(new external_sync_config { int_company = company, int_resourcetype = (int)ResourceType.Export, str_parameter1 = "EN", str_parameter4 = folder, str_parameter9 = "'LG04_'yyMMdd'##'" });

            XNamespace D = "http://services.agresso.com/schema/ABWDocument/2005/05/13";
            string order = Path.GetFileNameWithoutExtension(Directory.GetFiles(folder, "LG04_*.xml").Single());
            // The document file is named DS05_ followed by the order file's name.
            XElement document = XDocument.Load(Path.Combine(folder, $"DS05_{order}.xml")).Root.Element(D + "Documents").Element(D + "Document");
            // DocIndex1 holds the client and DocIndex2 the order number, 80100000 plus the
            // preinvoice id.
            Assert.Equal(("EN", (80100000 + preinvoice.id).ToString()), (document.Element(D + "DocIndex1").Value, document.Element(D + "DocIndex2").Value));
            // The supplier name, invoice number and document number with every non-alphanumeric
            // character dropped, followed by the preinvoice id: "Rör & Son", "F-77" and 300123
            // give "RrSonF77300123".
            string file = $"RrSonF77300123{preinvoice.id}.pdf";
            Assert.EndsWith(file, document.Element(D + "Pages").Elements(D + "Page").Single().Element(D + "Filename").Value);
            // The file holds the stored bytes unchanged.
            Assert.Equal(included.bin_invoice, File.ReadAllBytes(Path.Combine(folder, file)));
        }

        [Fact]
        public void ExportTimereport_books_an_approved_report_as_a_voucher_whose_lines_cancel_out()
        {
            // int_custom5 is 7, which the voucher's Dim2 is expected to carry in place of the
            // report's salesman category of 3.
            var order = Add(new workorder { int_custom5 = 7 });
            string data = $"<id>9001</id><int_workorder>{order.id}</int_workorder><time_date>2024-01-15</time_date><int_status>1</int_status><str_project>P-9</str_project><int_salesman_category>3</int_salesman_category>"
                        + "<row><str_name>Montage</str_name><str_article_no>TIM</str_article_no><dec_quantity>2,5</dec_quantity><dec_price>500</dec_price><dec_pricebuy>100</dec_pricebuy><int_unit>1</int_unit><str_voucher_account>4010</str_voucher_account><str_voucher_counteraccount>2990</str_voucher_counteraccount></row>";
            var queued = Add(new external_sync { int_company = company, int_objecttype = 8, int_task = 1, int_writebackid = "9001", str_data = data, time_created = DateTime.Now });

            Run(new external_sync_config
            {
                int_company = company, int_resourcetype = (int)ResourceType.ExportTimereport, str_parameter1 = "EN", str_parameter2 = "N", str_parameter4 = folder, str_parameter11 = "'GL07_'yyMMdd'##'",
                str_parameter12 = "BI", str_parameter13 = "GL", str_parameter14 = "TR", str_parameter15 = "7010", str_parameter16 = "1790",
                str_parameter7 = "Dim1=workorder.str_project,Dim2=WorkorderCustom5OrSalesmanCategory", str_parameter8 = "Dim1=workorder.str_project",
            });

            XElement voucher = XDocument.Load(Directory.GetFiles(folder, "GL07_*.xml").Single()).Root.Element(Trn + "Voucher");
            Assert.Equal("202401", voucher.Element(Lib + "Period").Value);
            var lines = voucher.Elements(Trn + "Transaction").Select(t => (
                t.Element(Trn + "GLAnalysis").Element(Lib + "Account").Value,
                decimal.Parse(t.Element(Trn + "Amounts").Element(Lib + "Amount").Value, CultureInfo.InvariantCulture),
                t.Element(Trn + "GLAnalysis").Element(Trn + "Dim2").Value)).ToList();
            // The account line and the counter-account line cancel out: 250 and -250.
            Assert.Equal(new[] { ("4010", 250m, "7"), ("2990", -250m, "") }, lines);
            Assert.NotNull(Queued(queued.id).time_completed);
        }

        [Fact]
        public void ExportTimereport_reverses_a_report_taken_out_of_approved_status_with_the_approvals_lines_negated()
        {
            var order = Add(new workorder { int_custom5 = 7 });
            // Status 0 with a previous status of 1 marks a report taken out of approval.
            string data = $"<id>9002</id><int_workorder>{order.id}</int_workorder><time_date>2024-01-15</time_date><int_status>0</int_status><int_status_previous>1</int_status_previous><str_project>P-9</str_project><int_salesman_category>3</int_salesman_category>"
                        + "<row><str_name>Montage</str_name><str_article_no>TIM</str_article_no><dec_quantity>2,5</dec_quantity><dec_price>500</dec_price><dec_pricebuy>100</dec_pricebuy><int_unit>1</int_unit><str_voucher_account>4010</str_voucher_account><str_voucher_counteraccount>2990</str_voucher_counteraccount></row>";
            Add(new external_sync { int_company = company, int_objecttype = 8, int_task = 1, int_writebackid = "9002", str_data = data, time_created = DateTime.Now });

            Run(new external_sync_config
            {
                int_company = company, int_resourcetype = (int)ResourceType.ExportTimereport, str_parameter1 = "EN", str_parameter2 = "N", str_parameter4 = folder, str_parameter11 = "'GL07_'yyMMdd'##'",
                str_parameter12 = "BI", str_parameter13 = "GL", str_parameter14 = "TR", str_parameter15 = "7010", str_parameter16 = "1790",
                str_parameter7 = "Dim1=workorder.str_project,Dim2=WorkorderCustom5OrSalesmanCategory", str_parameter8 = "Dim1=workorder.str_project",
            });

            XElement voucher = XDocument.Load(Directory.GetFiles(folder, "GL07_*.xml").Single()).Root.Element(Trn + "Voucher");
            var lines = voucher.Elements(Trn + "Transaction").Select(t => (
                t.Element(Trn + "GLAnalysis").Element(Lib + "Account").Value,
                decimal.Parse(t.Element(Trn + "Amounts").Element(Lib + "Amount").Value, CultureInfo.InvariantCulture),
                t.Element(Trn + "GLAnalysis").Element(Trn + "Dim2").Value)).ToList();
            // The same two lines as the approval, with both signs flipped.
            Assert.Equal(new[] { ("4010", -250m, "7"), ("2990", 250m, "") }, lines);
        }
    }
}
