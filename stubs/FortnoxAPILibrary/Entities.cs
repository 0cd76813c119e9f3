// Stand-in for the Fortnox client library (not served by any registry): the resources that the
// callers send and read. Values are kept as the text the service exchanges (numbers with a
// decimal point, "true"/"false", dates as yyyy-MM-dd), except where a caller reads a number;
// a property left Nothing is not sent.
// A resource travels as an element of its class name with one child element per property;
// a list travels inside an element of the property's name. A list answer (Articles, Customers,
// ...) carries TotalResources and TotalPages as attributes and one element per subset.
using System.Collections.Generic;
using FortnoxAPILibrary.Connectors;

namespace FortnoxAPILibrary
{
    /// <summary>One page of a list answer.</summary>
    public abstract class EntityCollection
    {
        public int TotalResources { get; set; }
        /// <summary>
        /// A Fortnox list answer also carries a CurrentPage attribute, but no property here matches
        /// it, so the reader skips it.
        /// </summary>
        public int TotalPages { get; set; }
    }

    /// <summary>
    /// The Fortnox article resource has many more fields, such as Type and Weight. The reader drops
    /// any answer element that has no matching property, so those values are lost on a read and
    /// cannot be sent.
    /// </summary>
    public class Article
    {
        public string ArticleNumber { get; set; }
        public string Description { get; set; }
        public string Unit { get; set; }
        public string Note { get; set; }
        public string Active { get; set; }
        public string PurchasePrice { get; set; }
    }

    public class ArticleSubset
    {
        public string ArticleNumber { get; set; }
        public string Description { get; set; }
        public string DisposableQuantity { get; set; }
        public string EAN { get; set; }
        public string Housework { get; set; }
        public string PurchasePrice { get; set; }
        public string QuantityInStock { get; set; }
        public string ReservedQuantity { get; set; }
        public string StockPlace { get; set; }
        public string StockValue { get; set; }
        public string Unit { get; set; }
        public string WebshopArticle { get; set; }
        public string Url { get; set; }
    }

    public class Articles : EntityCollection
    {
        public List<ArticleSubset> ArticleSubset { get; set; } = new List<ArticleSubset>();
    }

    /// <summary>
    /// A Fortnox customer has further fields, such as DeliveryAddress1 and VATNumber. With no
    /// property for them, a read drops them, and Create cannot send them.
    /// </summary>
    public class Customer
    {
        public string CustomerNumber { get; set; }
        public string Name { get; set; }
        public string OrganisationNumber { get; set; }
        public string Address1 { get; set; }
        public string Address2 { get; set; }
        public string ZipCode { get; set; }
        public string City { get; set; }
        public string CountryCode { get; set; }
        public string Phone1 { get; set; }
        public string Phone2 { get; set; }
        public string Fax { get; set; }
        public string Email { get; set; }
        public string EmailInvoice { get; set; }
        public string YourReference { get; set; }
        public string PriceList { get; set; }
        public string TermsOfPayment { get; set; }
        public string Active { get; set; }
        public CustomerConnector.VATType? VATType { get; set; }
    }

    /// <summary>
    /// In a Fortnox customer list, each row also carries fields such as Name, Email and
    /// OrganisationNumber. Here a row keeps only the number, so callers must call Get for anything
    /// else.
    /// </summary>
    public class CustomerSubset
    {
        public string CustomerNumber { get; set; }
    }

    public class Customers : EntityCollection
    {
        public List<CustomerSubset> CustomerSubset { get; set; } = new List<CustomerSubset>();
    }

    public class Project
    {
        public string ProjectNumber { get; set; }
        public string Description { get; set; }
        public string ProjectLeader { get; set; }
        public string Comments { get; set; }
        public string StartDate { get; set; }
        public string EndDate { get; set; }
        public ProjectConnector.Status? Status { get; set; }
    }

    public class ProjectSubset
    {
        public string ProjectNumber { get; set; }
    }

    public class Projects : EntityCollection
    {
        public List<ProjectSubset> ProjectSubset { get; set; } = new List<ProjectSubset>();
    }

    /// <summary>
    /// A Fortnox invoice also carries fields such as Currency and the delivery address. These are
    /// skipped on a read and never sent by Create.
    /// </summary>
    public class Invoice
    {
        public string DocumentNumber { get; set; }
        public InvoiceConnector.InvoiceType? InvoiceType { get; set; }
        public string CustomerNumber { get; set; }
        public string CustomerName { get; set; }
        public string Address1 { get; set; }
        public string Address2 { get; set; }
        public string ZipCode { get; set; }
        public string City { get; set; }
        public string InvoiceDate { get; set; }
        public string DueDate { get; set; }
        public string TermsOfPayment { get; set; }
        public string OurReference { get; set; }
        public string YourReference { get; set; }
        public string YourOrderNumber { get; set; }
        public string PriceList { get; set; }
        public string Project { get; set; }
        public string CostCenter { get; set; }
        public string AdministrationFee { get; set; }
        public string Freight { get; set; }
        public string RoundOff { get; set; }
        public string Credit { get; set; }
        public string Total { get; set; }
        public string TotalVAT { get; set; }
        /// <summary>A number: the callers read it as one.</summary>
        public double? TotalToPay { get; set; }
        public string Cancelled { get; set; }
        public string Sent { get; set; }
        public List<InvoiceRow> InvoiceRows { get; set; } = new List<InvoiceRow>();
    }

    public class InvoiceRow
    {
        public string ArticleNumber { get; set; }
        public string Description { get; set; }
        public string Unit { get; set; }
        public string DeliveredQuantity { get; set; }
        public string Price { get; set; }
        public string Discount { get; set; }
        public InvoiceConnector.DiscountType? DiscountType { get; set; }
        public string CostCenter { get; set; }
        public string Project { get; set; }
        public string Total { get; set; }
        public string VAT { get; set; }
    }

    public class InvoiceSubset
    {
        public string DocumentNumber { get; set; }
        public string NoxFinans { get; set; }
    }

    public class Invoices : EntityCollection
    {
        public List<InvoiceSubset> InvoiceSubset { get; set; } = new List<InvoiceSubset>();
    }

    public class InvoicePayment
    {
        public string Number { get; set; }
        public string InvoiceNumber { get; set; }
        public string AmountCurrency { get; set; }
        public string PaymentDate { get; set; }
    }

    public class InvoicePaymentSubset
    {
        public string Number { get; set; }
    }

    public class InvoicePayments : EntityCollection
    {
        public List<InvoicePaymentSubset> InvoicePaymentSubset { get; set; } = new List<InvoicePaymentSubset>();
    }

    public class SupplierInvoice
    {
        public string GivenNumber { get; set; }
        public string SupplierNumber { get; set; }
        public string SupplierName { get; set; }
        public string InvoiceNumber { get; set; }
        public string InvoiceDate { get; set; }
        public string DueDate { get; set; }
        public string Currency { get; set; }
        public string CurrencyRate { get; set; }
        public string OCR { get; set; }
        public string Total { get; set; }
        public string VAT { get; set; }
        public string Credit { get; set; }
        public string Cancelled { get; set; }
        public List<SupplierInvoiceRow> SupplierInvoiceRows { get; set; } = new List<SupplierInvoiceRow>();
    }

    public class SupplierInvoiceRow
    {
        public string Account { get; set; }
        public string AccountDescription { get; set; }
        public string CostCenter { get; set; }
        public string Project { get; set; }
        public string Total { get; set; }
    }

    public class SupplierInvoiceSubset
    {
        public string GivenNumber { get; set; }
    }

    public class SupplierInvoices : EntityCollection
    {
        public List<SupplierInvoiceSubset> SupplierInvoiceSubset { get; set; } = new List<SupplierInvoiceSubset>();
    }

    public class SupplierInvoicePayment
    {
        public string Number { get; set; }
        public string InvoiceNumber { get; set; }
        public string AmountCurrency { get; set; }
        public string PaymentDate { get; set; }
    }

    public class SupplierInvoicePaymentSubset
    {
        public string Number { get; set; }
    }

    public class SupplierInvoicePayments : EntityCollection
    {
        public List<SupplierInvoicePaymentSubset> SupplierInvoicePaymentSubset { get; set; } = new List<SupplierInvoicePaymentSubset>();
    }

    public class SupplierInvoiceAccrual
    {
        public string SupplierInvoiceNumber { get; set; }
        public string AccrualAccount { get; set; }
        public string CostAccount { get; set; }
        public string Description { get; set; }
        public string StartDate { get; set; }
        public string EndDate { get; set; }
        public string Times { get; set; }
        public SupplierInvoiceAccrualConnector.Period? Period { get; set; }
        public string Total { get; set; }
        public List<SupplierInvoiceAccrualRow> SupplierInvoiceAccrualRows { get; set; } = new List<SupplierInvoiceAccrualRow>();
    }

    public class SupplierInvoiceAccrualRow
    {
        public string Account { get; set; }
        public string CostCenter { get; set; }
        public string Project { get; set; }
        public string Debit { get; set; }
        public string Credit { get; set; }
    }

    public class SupplierInvoiceFileConnection
    {
        public string FileId { get; set; }
        public string SupplierInvoiceNumber { get; set; }
    }

    public class Supplier
    {
        public string SupplierNumber { get; set; }
        public string Name { get; set; }
        public string OrganisationNumber { get; set; }
        public string Address1 { get; set; }
        public string Address2 { get; set; }
        public string VisitingAddress { get; set; }
        public string ZipCode { get; set; }
        public string City { get; set; }
        public string Phone1 { get; set; }
        public string Phone2 { get; set; }
        public string Email { get; set; }
        public string WWW { get; set; }
        public string BG { get; set; }
        public string PG { get; set; }
        public string OurCustomerNumber { get; set; }
        public string TermsOfPayment { get; set; }
        public string PreDefinedAccount { get; set; }
        public string Active { get; set; }
    }

    public class SupplierSubset
    {
        public string SupplierNumber { get; set; }
    }

    public class Suppliers : EntityCollection
    {
        public List<SupplierSubset> SupplierSubset { get; set; } = new List<SupplierSubset>();
    }

    public class Currency
    {
        public string Code { get; set; }
    }

    public class CurrencySubset
    {
        public string Code { get; set; }
    }

    public class Currencies : EntityCollection
    {
        public List<CurrencySubset> CurrencySubset { get; set; } = new List<CurrencySubset>();
    }

    public class Account
    {
        public string Number { get; set; }
        public string Description { get; set; }
        public string Active { get; set; }
        public AccountConnector.ProjectSettingsValue? ProjectSettings { get; set; }
        public AccountConnector.CostCenterSettingsValue? CostCenterSettings { get; set; }
    }

    public class AccountSubset
    {
        public string Number { get; set; }
    }

    public class Accounts : EntityCollection
    {
        public List<AccountSubset> AccountSubset { get; set; } = new List<AccountSubset>();
    }

    public class CostCenter
    {
        public string Code { get; set; }
        public string Description { get; set; }
    }

    public class CostCenterSubset
    {
        public string Code { get; set; }
    }

    public class CostCenters : EntityCollection
    {
        public List<CostCenterSubset> CostCenterSubset { get; set; } = new List<CostCenterSubset>();
    }

    public class Voucher
    {
        public string VoucherSeries { get; set; }
        public string VoucherNumber { get; set; }
        public string Year { get; set; }
        public string Description { get; set; }
        public string TransactionDate { get; set; }
        public string ReferenceNumber { get; set; }
        public string ReferenceType { get; set; }
        public List<VoucherRow> VoucherRows { get; set; } = new List<VoucherRow>();
    }

    public class VoucherRow
    {
        public string Account { get; set; }
        public string Debit { get; set; }
        public string Credit { get; set; }
        public string CostCenter { get; set; }
        public string Project { get; set; }
        public string Description { get; set; }
        public string TransactionInformation { get; set; }
        public string Removed { get; set; }
    }

    public class VoucherSubset
    {
        public string VoucherSeries { get; set; }
        public string VoucherNumber { get; set; }
    }

    public class Vouchers : EntityCollection
    {
        public List<VoucherSubset> VoucherSubset { get; set; } = new List<VoucherSubset>();
    }

    public class Price
    {
        public string PriceList { get; set; }
        public string ArticleNumber { get; set; }
        public string PriceValue { get; set; }
    }

    public class PriceSubset
    {
        public string PriceList { get; set; }
        public string ArticleNumber { get; set; }
        public string FromQuantity { get; set; }
        public string Price { get; set; }
        public string Url { get; set; }
    }

    public class Prices : EntityCollection
    {
        public List<PriceSubset> PriceSubset { get; set; } = new List<PriceSubset>();
    }

    public class PriceList
    {
        public string Code { get; set; }
        public string Description { get; set; }
    }

    public class PriceListSubset
    {
        public string Code { get; set; }
    }

    public class PriceLists : EntityCollection
    {
        public List<PriceListSubset> PriceListSubset { get; set; } = new List<PriceListSubset>();
    }

    /// <summary>
    /// A Fortnox financial year also has FromDate and ToDate, which this class drops. In this stub
    /// the same class is both the list row and what Get returns for one year.
    /// </summary>
    public class FinancialYearSubset
    {
        public string Id { get; set; }
    }

    public class FinancialYears : EntityCollection
    {
        public List<FinancialYearSubset> FinancialYearSubset { get; set; } = new List<FinancialYearSubset>();
    }

    /// <summary>A folder of the file archive.</summary>
    public class Folder
    {
        public string Id { get; set; }
    }

    /// <summary>A file stored in the archive.</summary>
    public class File
    {
        public string Id { get; set; }
    }
}
