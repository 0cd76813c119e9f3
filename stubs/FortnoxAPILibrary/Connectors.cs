// Stand-in for the Fortnox client library (not served by any registry): one connector per
// resource of the Fortnox REST API that the callers use, with the calls and options they use.
// Paths: GET resource (list), GET resource/key, POST resource, PUT resource/key,
// PUT resource/key/action.
using System;
using System.Globalization;
using System.Text;

namespace FortnoxAPILibrary.Connectors
{
    public class ArticleConnector : EntityConnector<Article, Articles>
    {
        public ArticleConnector() : base("articles") { }

        public Sort.By.Article? SortBy { get => (Sort.By.Article?)SortField; set => SortField = value; }
    }

    public class CustomerConnector : EntityConnector<Customer, Customers>
    {
        /// <summary>
        /// Only SEREVERSEDVAT is declared, while Fortnox customers can also have SEVAT, EUVAT,
        /// EUREVERSEDVAT or EXPORT; the XML reader sets an enum only when the text matches a
        /// declared name, so a customer read with one of those keeps VATType unset.
        /// </summary>
        public enum VATType { SEREVERSEDVAT }

        public CustomerConnector() : base("customers") { }

        public Sort.By.Customer? SortBy { get => (Sort.By.Customer?)SortField; set => SortField = value; }

        public Customer Create(Customer customer) => CreateEntity(customer);
    }

    public class ProjectConnector : EntityConnector<Project, Projects>
    {
        /// <summary>
        /// Fortnox projects can also be NOTSTARTED, which this enum lacks, so a project read in
        /// that state keeps Status unset.
        /// </summary>
        public enum Status { ONGOING, COMPLETED }

        public ProjectConnector() : base("projects") { }

        public Project Create(Project project) => CreateEntity(project);

        public Project Update(Project project) => UpdateEntity(project, project.ProjectNumber);
    }

    public class InvoiceConnector : EntityConnector<Invoice, Invoices>
    {
        /// <summary>Normal is the name the callers give INVOICE when they create one.</summary>
        public enum InvoiceType { INVOICE = 0, Normal = INVOICE, AGREEMENTINVOICE = 3 }

        public enum DiscountType { PERCENT }

        public InvoiceConnector() : base("invoices") { }

        public Sort.By.Invoice? SortBy { get => (Sort.By.Invoice?)SortField; set => SortField = value; }

        public Invoice Create(Invoice invoice) => CreateEntity(invoice);
    }

    public class InvoicePaymentConnector : EntityConnector<InvoicePayment, InvoicePayments>
    {
        public InvoicePaymentConnector() : base("invoicepayments") { }
    }

    public class SupplierInvoiceConnector : EntityConnector<SupplierInvoice, SupplierInvoices>
    {
        public SupplierInvoiceConnector() : base("supplierinvoices") { }

        public SupplierInvoice Create(SupplierInvoice invoice) => CreateEntity(invoice);

        public SupplierInvoice Update(SupplierInvoice invoice) => UpdateEntity(invoice, invoice.GivenNumber);

        public SupplierInvoice Cancel(string givenNumber) => Action(givenNumber, "cancel");

        public SupplierInvoice Bookkeep(string givenNumber) => Action(givenNumber, "bookkeep");
    }

    public class SupplierInvoicePaymentConnector : EntityConnector<SupplierInvoicePayment, SupplierInvoicePayments>
    {
        public SupplierInvoicePaymentConnector() : base("supplierinvoicepayments") { }
    }

    /// <summary>
    /// This stub only creates accruals, though the Fortnox service also reads, lists, updates and
    /// deletes them.
    /// </summary>
    public class SupplierInvoiceAccrualConnector : BaseConnector
    {
        public enum Period { month }

        public SupplierInvoiceAccrualConnector() : base("supplierinvoiceaccruals") { }

        public SupplierInvoiceAccrual Create(SupplierInvoiceAccrual accrual) => Send<SupplierInvoiceAccrual>("POST", Resource, null, accrual);
    }

    public class SupplierInvoiceFileConnectionConnector : BaseConnector
    {
        public SupplierInvoiceFileConnectionConnector() : base("supplierinvoicefileconnections") { }

        public SupplierInvoiceFileConnection Create(SupplierInvoiceFileConnection connection) => Send<SupplierInvoiceFileConnection>("POST", Resource, null, connection);
    }

    public class SupplierConnector : EntityConnector<Supplier, Suppliers>
    {
        public SupplierConnector() : base("suppliers") { }

        public Sort.By.Supplier? SortBy { get => (Sort.By.Supplier?)SortField; set => SortField = value; }

        public Supplier Create(Supplier supplier) => CreateEntity(supplier);
    }

    public class CurrencyConnector : EntityConnector<Currency, Currencies>
    {
        public CurrencyConnector() : base("currencies") { }
    }

    public class AccountConnector : EntityConnector<Account, Accounts>
    {
        public enum ProjectSettingsValue { OPTIONAL, REQUIRED, NOTALLOWED }

        public enum CostCenterSettingsValue { OPTIONAL, REQUIRED, NOTALLOWED }

        public AccountConnector() : base("accounts") { }
    }

    public class CostCenterConnector : EntityConnector<CostCenter, CostCenters>
    {
        public CostCenterConnector() : base("costcenters") { }
    }

    /// <summary>Vouchers belong to a financial year: FinancialYearID goes with every request.</summary>
    public class VoucherConnector : EntityConnector<Voucher, Vouchers>
    {
        public VoucherConnector() : base("vouchers") { }

        public string FinancialYearID { get; set; }

        protected override string ExtraQuery => Query("financialyear", FinancialYearID);

        public Voucher Create(Voucher voucher) => CreateEntity(voucher);
    }

    public class PriceConnector : EntityConnector<Price, Prices>
    {
        public PriceConnector() : base("prices") { }

        public Sort.By.Price? SortBy { get => (Sort.By.Price?)SortField; set => SortField = value; }
    }

    public class PriceListConnector : EntityConnector<PriceList, PriceLists>
    {
        public PriceListConnector() : base("pricelists") { }
    }

    public class FinancialYearConnector : EntityConnector<FinancialYearSubset, FinancialYears>
    {
        public FinancialYearConnector() : base("financialyears") { }

        public Sort.By.FinancialYear? SortBy { get => (Sort.By.FinancialYear?)SortField; set => SortField = value; }
    }

    /// <summary>The file archive: folders are found by path, files are uploaded into a folder.</summary>
    public class ArchiveConnector : BaseConnector
    {
        public enum RootFolder { InkomnaFakturor }

        public ArchiveConnector() : base("archive") { }

        public Folder Find(RootFolder folder) => Send<Folder>("GET", Resource, Query("path", folder.ToString()));

        /// <summary>Sends the file as multipart/form-data (field "file") into the folder.</summary>
        public File UploadFile(string filePath, string folderId)
        {
            var boundary = "----" + Guid.NewGuid().ToString("N");
            var head = Encoding.UTF8.GetBytes("--" + boundary + "\r\n" +
                "Content-Disposition: form-data; name=\"file\"; filename=\"" + System.IO.Path.GetFileName(filePath) + "\"\r\n" +
                "Content-Type: application/octet-stream\r\n\r\n");
            var content = System.IO.File.ReadAllBytes(filePath);
            var tail = Encoding.UTF8.GetBytes("\r\n--" + boundary + "--\r\n");
            var body = new byte[head.Length + content.Length + tail.Length];
            head.CopyTo(body, 0);
            content.CopyTo(body, head.Length);
            tail.CopyTo(body, head.Length + content.Length);
            var xml = Send("POST", Resource, Query("folderid", folderId), body, "multipart/form-data; boundary=" + boundary);
            return xml == null ? null : FortnoxXml.Read<File>(xml);
        }
    }
}
