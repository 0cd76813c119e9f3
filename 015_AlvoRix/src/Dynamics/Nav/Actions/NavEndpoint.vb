' Describes NAV OData resources and maps their entry properties onto local import entities. Each
' class sets the ResourceName that Import.GetResources appends to the base URL, and some also set
' a page size in MaxItemsPerPage. The Map functions build a new entity from a Content property bag
' for insert. The SetData methods overwrite selected fields on an entity that is already stored,
' and none of them changes int_company. Numeric text is converted by swapping the dot for a comma
' before Double.Parse. The credit memo class stores both amounts negated, and its invoices are
' typed "K" instead of "F".
Namespace Dynamics.Nav.Actions
    ''' <summary>
    ''' Base for every resource. ResourceName is the path segment after the service URL, and
    ''' MaxItemsPerPage stays 0 unless a subclass constructor sets it.
    ''' </summary>
    Public Class NavEndpoint
        Public Property ResourceName As String
        Public Property MaxItemsPerPage As Integer

    End Class

    Public Class NavSupplierInvoiceHeader
        Inherits NavEndpoint

        Public Sub New()
            ResourceName = "PurchaseInvoiceHeader"
        End Sub

    End Class

    ''' <summary>
    ''' Targets the same resource name as NavSalesInvoiceHeader, but it sets no page size and has no
    ''' mapping methods.
    ''' </summary>
    Public Class NavInvoiceHeader
        Inherits NavEndpoint

        Public Sub New()
            ResourceName = "SalesInvoiceHeader"
        End Sub

    End Class

    Public Class NavItemList
        Inherits NavEndpoint

        Public Sub New()
            ResourceName = "ItemList"

        End Sub

        ''' <summary>
        ''' Builds an article for insert. Description becomes the name, and time_created takes the
        ''' local clock at the moment of mapping.
        ''' </summary>
        Public Function MapToImportedEntity(properties As Models.Content) As JalraTor.Models.article
            Return New JalraTor.Models.article With {
                .str_no = properties("No"),
                .str_name = properties("Description"),
                .time_created = Now()
            }
        End Function

        ''' <summary>
        ''' Refreshes the name and stamps time_modified; str_no and time_created keep their stored
        ''' values.
        ''' </summary>
        Public Sub SetDataOnEntityInDb(properties As Models.Content, entityInDb As JalraTor.Models.article)
            entityInDb.str_name = properties("Description")
            entityInDb.time_modified = Now()
        End Sub
        ''' <summary>
        ''' This overload is picked by its leading company argument. The buy price comes from
        ''' Unit_Cost_Local: for example "12.50" becomes "12,50", which reads as 12.5 where the
        ''' current culture uses a comma as decimal separator. Text that is not a number makes
        ''' Double.Parse throw, and nothing here catches it.
        ''' </summary>
        Public Function MapToImportedEntity(intCompany As Integer, properties As Models.Content) As JalraTor.imported_article
            Return New JalraTor.imported_article With {
                .int_company = intCompany,
                .str_no = properties("No"),
                .dec_pricebuy = Double.Parse(Replace(properties("Unit_Cost_Local"), ".", ",")),
                .str_name = properties("Description")
            }
        End Function

        ''' <summary>
        ''' Updates only the buy price and the name, using the same dot-to-comma conversion as the
        ''' insert mapping.
        ''' </summary>
        Public Sub SetDataOnEntityInDb(properties As Models.Content, entityInDb As JalraTor.imported_article)
            entityInDb.dec_pricebuy = Double.Parse(Replace(properties("Unit_Cost_Local"), ".", ","))
            entityInDb.str_name = properties("Description")
        End Sub
    End Class

    ''' <summary>
    ''' Vendor list rows feed imported_supplier records, both for insert and for update.
    ''' </summary>
    Public Class NavVendorList
        Inherits NavEndpoint

        Public Sub New()
            ResourceName = "VendorList"
        End Sub

        ''' <summary>
        ''' Fields that have no vendor-list source are set to empty strings, and Payment_Terms_Code
        ''' fills both terms fields. Blocked is trimmed, so a blank or all-space value gives
        ''' int_inactive 0 and any other text, such as "X", gives 1.
        ''' </summary>
        Public Function MapToImportedSupplier(int_company As Integer, properties As Models.Content) As JalraTor.imported_supplier
            Return New JalraTor.imported_supplier With {
                .int_company = int_company,
                .str_organisation_number = properties("Registration_No"),
                .str_bgiro = "",
                .str_pgiro = "",
                .str_telephone = properties("Phone_No"),
                .str_telephone2 = "",
                .str_number = properties("No"),
                .str_name = properties("Name"),
                .str_our_customer_number = "",
                .str_mailing_address = properties("Address"),
                .str_zipcode = properties("Post_Code"),
                .str_city = properties("City"),
                .str_code_of_terms_of_payment = properties("Payment_Terms_Code"),
                .str_mailing_address2 = properties("Address_2"),
                .str_www = properties("Home_Page"),
                .str_email = properties("E_Mail"),
                .str_preacct = "",
                .str_termsofpayment = properties("Payment_Terms_Code"),
                .int_inactive = IIf(properties("Blocked").Trim() = "", 0, 1),
                .int_nodelete = 0    ' !!! DELETE FLAG !!!
              }
        End Function

        ''' <summary>
        ''' Rewrites every mapped field, str_number included. int_company and int_nodelete are not
        ''' touched, so the stored values of both survive an update.
        ''' </summary>
        Public Sub SetDataOnSupplierInDb(properties As Models.Content, importedSupplier As JalraTor.imported_supplier)
            importedSupplier.str_organisation_number = properties("Registration_No")
            importedSupplier.str_bgiro = ""
            importedSupplier.str_pgiro = ""
            importedSupplier.str_telephone = properties("Phone_No")
            importedSupplier.str_telephone2 = ""
            importedSupplier.str_number = properties("No")
            importedSupplier.str_name = properties("Name")
            importedSupplier.str_our_customer_number = ""
            importedSupplier.str_mailing_address = properties("Address")
            importedSupplier.str_zipcode = properties("Post_Code")
            importedSupplier.str_city = properties("City")
            importedSupplier.str_code_of_terms_of_payment = properties("Payment_Terms_Code")
            importedSupplier.str_mailing_address2 = properties("Address_2")
            importedSupplier.str_www = properties("Home_Page")
            importedSupplier.str_email = properties("E_Mail")
            importedSupplier.str_preacct = ""
            importedSupplier.str_termsofpayment = properties("Payment_Terms_Code")
            ' Uses the same trimmed-blank rule as MapToImportedSupplier, so insert and update
            ' agree on the inactive flag.
            importedSupplier.int_inactive = IIf(properties("Blocked").Trim() = "", 0, 1)

        End Sub

    End Class


    Public Class NavVendorBankAccountList
        Inherits NavEndpoint
        Public Sub New()
            ResourceName = "VendorBankAccountList"
        End Sub

        Public Sub SetDataOnSupplier(properties As Models.Content, importedSupplier As JalraTor.imported_supplier)

            importedSupplier.str_organisation_number = If(properties(""), "")

        End Sub


    End Class

    Public Class NavCustomerList
        Inherits NavEndpoint

        Public Sub New()
            ResourceName = "CustomerList"
        End Sub
    End Class
    ''' <summary>
    ''' Follows the same pattern as NavItemList, but reads Name and Unit_Cost instead of Description
    ''' and Unit_Cost_Local.
    ''' </summary>
    Public Class NavResourceGroupList
        Inherits NavEndpoint

        Public Sub New()
            ResourceName = "ResourceGroupList"
        End Sub

        Public Function MapToImportedEntity(properties As Models.Content) As JalraTor.Models.article
            Return New JalraTor.Models.article With {
                .str_no = properties("No"),
                .str_name = properties("Name"),
                .time_created = Now()
            }
        End Function

        Public Sub SetDataOnEntityInDb(properties As Models.Content, entityInDb As JalraTor.Models.article)
            entityInDb.str_name = properties("Name")
            entityInDb.time_modified = Now()
        End Sub
        ''' <summary>
        ''' The buy price comes from Unit_Cost through the dot-to-comma conversion, so text that is
        ''' not a number throws from Double.Parse.
        ''' </summary>
        Public Function MapToImportedEntity(intCompany As Integer, properties As Models.Content) As JalraTor.imported_article
            Return New JalraTor.imported_article With {
                .int_company = intCompany,
                .str_no = properties("No"),
                .dec_pricebuy = Double.Parse(Replace(properties("Unit_Cost"), ".", ",")),
                .str_name = properties("Name")
            }
        End Function
        Public Sub SetDataOnEntityInDb(properties As Models.Content, entityInDb As JalraTor.imported_article)
            entityInDb.dec_pricebuy = Double.Parse(Replace(properties("Unit_Cost"), ".", ","))
            entityInDb.str_name = properties("Name")
        End Sub
    End Class
    ''' <summary>
    ''' Maps the same fields as NavResourceGroupList, but from the ResourceList resource.
    ''' </summary>
    Public Class NavResource
        Inherits NavEndpoint

        Public Sub New()
            ResourceName = "ResourceList"
        End Sub

        Public Function MapToImportedEntity(properties As Models.Content) As JalraTor.Models.article
            Return New JalraTor.Models.article With {
                .str_no = properties("No"),
                .str_name = properties("Name"),
                .time_created = Now()
            }
        End Function

        Public Sub SetDataOnEntityInDb(properties As Models.Content, entityInDb As JalraTor.Models.article)
            entityInDb.str_name = properties("Name")
            entityInDb.time_modified = Now()
        End Sub
        Public Function MapToImportedEntity(intCompany As Integer, properties As Models.Content) As JalraTor.imported_article
            Return New JalraTor.imported_article With {
                .int_company = intCompany,
                .str_no = properties("No"),
                .dec_pricebuy = Double.Parse(Replace(properties("Unit_Cost"), ".", ",")),
                .str_name = properties("Name")
            }
        End Function
        ''' <summary>
        ''' Refreshes the price and the name; company and item number stay as stored.
        ''' </summary>
        Public Sub SetDataOnEntityInDb(properties As Models.Content, entityInDb As JalraTor.imported_article)
            entityInDb.dec_pricebuy = Double.Parse(Replace(properties("Unit_Cost"), ".", ","))
            entityInDb.str_name = properties("Name")
        End Sub

    End Class

    Public Class NavCustomer
        Inherits NavEndpoint

        Public Sub New()
            ResourceName = "Customer"
        End Sub
    End Class


    Public Class NavGlAccount
        Inherits NavEndpoint


        Public Sub New()
            ResourceName = "GLAccountList"
        End Sub

        ''' <summary>
        ''' Blocked is compared with the exact text "false". Only that value gives 0, while "true",
        ''' an empty value or "False" all give 1.
        ''' </summary>
        Public Function MapToImportedAccount(int_company As Integer, properties As Models.Content) As JalraTor.imported_account
            Return New JalraTor.imported_account With {
                    .int_company = int_company,
                    .str_number = properties("No"),
                    .str_text = properties("Name"),
                    .int_inactive = IIf(properties("Blocked") = "false", 0, 1),
                    .int_profitcentreallowed = 2,
                    .int_projectallowed = 2
                }
        End Function

        ''' <summary>
        ''' Updates only the text and the inactive flag, with the same exact "false" rule; the
        ''' account number stays as stored.
        ''' </summary>
        Public Sub SetDataOnAccountInDb(properties As Models.Content, accountInDb As JalraTor.imported_account)
            accountInDb.str_text = properties("Name")
            accountInDb.int_inactive = IIf(properties("Blocked") = "false", 0, 1)
        End Sub

    End Class


    Public Class NavSalesInvoiceHeader
        Inherits NavEndpoint

        ''' <summary>
        ''' The page size defaults to 1000 and is kept in MaxItemsPerPage.
        ''' </summary>
        Public Sub New(Optional itemsPerPage As Integer = 1000)
            ResourceName = "SalesInvoiceHeader"
            MaxItemsPerPage = itemsPerPage
        End Sub

        ''' <summary>
        ''' Marks the record as invoice type "F". dec_sum and the project values come from the
        ''' caller, not from the header. CInt needs a numeric document number, so "103001" gives
        ''' 103001, while text with letters throws. Left keeps the first ten characters, the date
        ''' part of a yyyy-MM-ddThh:mm:ss value.
        ''' </summary>
        Public Function MapToImportedInvoice(int_company As Integer, properties As Models.Content, int_project0 As Integer, int_project1 As Integer, int_project2 As Integer, str_project As String, dec_sum As Decimal) As JalraTor.imported_invoice
            Return New JalraTor.imported_invoice With {
                    .int_company = int_company,
                    .int_documentno = CInt(properties("No")),
                    .str_invoicetype = "F",
                    .time_invoicedate = Left(properties("Document_Date"), 10),
                    .str_customername = properties("Sell_to_Customer_Name"),
                    .dec_sum = dec_sum,
                    .int_project0 = int_project0,
                    .int_project1 = int_project1,
                    .int_project2 = int_project2,
                    .str_project = str_project,
                    .str_due_date = Left(properties("Due_Date"), 10),
                    .dec_invoice_total = Double.Parse(Replace(properties("Amount_Including_VAT"), ".", ","))
            }
        End Function

        ''' <summary>
        ''' Rewrites the type, both dates, the customer name and both amounts. Company, document
        ''' number and the project fields keep their stored values.
        ''' </summary>
        Public Sub SetDataOnInvoiceInDb(properties As Models.Content, invoiceInDb As JalraTor.imported_invoice, int_project0 As Integer, int_project1 As Integer, int_project2 As Integer, str_project As String, dec_sum As Decimal)
            invoiceInDb.str_invoicetype = "F"
            invoiceInDb.time_invoicedate = Left(properties("Document_Date"), 10)
            invoiceInDb.str_customername = properties("Sell_to_Customer_Name")
            invoiceInDb.dec_sum = dec_sum
            invoiceInDb.str_due_date = Left(properties("Due_Date"), 10)
            invoiceInDb.dec_invoice_total = Double.Parse(Replace(properties("Amount_Including_VAT"), ".", ","))
        End Sub

    End Class


    Public Class NavPostedSalesInvoiceLines
        Inherits NavEndpoint
        Public Sub New()
            ResourceName = "PostedSalesInvoiceLines"
        End Sub

    End Class

    Public Class NavSalesCreditMemoHeader
        Inherits NavEndpoint

        ''' <summary>
        ''' The page size defaults to 1000, the same as the invoice header.
        ''' </summary>
        Public Sub New(Optional itemsPerPage As Integer = 1000)
            ResourceName = "SalesCreditMemoHeader"
            MaxItemsPerPage = itemsPerPage
        End Sub

        ''' <summary>
        ''' Marks the record as type "K" and negates both amounts. dec_sum goes through text and
        ''' back: CStr formats it in the current culture, dots become commas, and Double.Parse reads
        ''' it again, so 250.75 ends as -250.75 where the comma is the decimal separator.
        ''' </summary>
        Public Function MapToImportedInvoice(int_company As Integer, properties As Models.Content, int_project0 As Integer, int_project1 As Integer, int_project2 As Integer, str_project As String, dec_sum As Decimal) As JalraTor.imported_invoice
            Return New JalraTor.imported_invoice With {
                    .int_company = int_company,
                    .int_documentno = CInt(properties("No")),
                    .str_invoicetype = "K",
                    .time_invoicedate = Left(properties("Document_Date"), 10),
                    .str_customername = properties("Sell_to_Customer_Name"),
                    .dec_sum = Double.Parse(Replace(CStr(dec_sum), ".", ",")) * -1,
                    .int_project0 = int_project0,
                    .int_project1 = int_project1,
                    .int_project2 = int_project2,
                    .str_project = str_project,
                    .str_due_date = Left(properties("Due_Date"), 10),
                    .dec_invoice_total = Double.Parse(Replace(properties("Amount_Including_VAT"), ".", ",")) * -1
            }
        End Function

        ''' <summary>
        ''' Like the invoice update, this leaves company, document number and project fields as
        ''' stored, but it writes the negated amounts.
        ''' </summary>
        Public Sub SetDataOnInvoiceInDb(properties As Models.Content, invoiceInDb As JalraTor.imported_invoice, int_project0 As Integer, int_project1 As Integer, int_project2 As Integer, str_project As String, dec_sum As Decimal)
            invoiceInDb.str_invoicetype = "K"
            invoiceInDb.time_invoicedate = Left(properties("Document_Date"), 10)
            invoiceInDb.str_customername = properties("Sell_to_Customer_Name")
            invoiceInDb.dec_sum = Double.Parse(Replace(CStr(dec_sum), ".", ",")) * -1
            invoiceInDb.str_due_date = Left(properties("Due_Date"), 10)
            invoiceInDb.dec_invoice_total = Double.Parse(Replace(properties("Amount_Including_VAT"), ".", ",")) * -1
        End Sub

    End Class

    Public Class NavPostedSalesCrMemoLines
        Inherits NavEndpoint
        Public Sub New()
            ResourceName = "PostedSalesCrMemoLines"
        End Sub

    End Class

    Public Class NavDetailedCustomerLedgerEntries
        Inherits NavEndpoint

        ''' <summary>
        ''' The page size defaults to 1000.
        ''' </summary>
        Public Sub New(Optional itemsPerPage As Integer = 1000)
            ResourceName = "DetailedCustomerLedgerEntries"
            MaxItemsPerPage = itemsPerPage
        End Sub

    End Class

    Public Class NavItemPricetemplateLines
        Inherits NavEndpoint

        Public Sub New()
            ResourceName = "ItemPricetemplateLines"
        End Sub
        ''' <summary>
        ''' Builds a price row keyed by the Template and Item_No properties, with the unit price
        ''' converted dot-to-comma before parsing.
        ''' </summary>
        Public Function MapToImportedPrice(int_company As Integer, properties As Models.Content) As JalraTor.Models.imported_price
            Return New JalraTor.Models.imported_price With {
                    .int_company = int_company,
                    .str_pricelist = properties("Template"),
                    .str_no = properties("Item_No"),
                    .dec_price = Double.Parse(Replace(properties("Unit_Price"), ".", ","))
            }
        End Function

        ''' <summary>
        ''' Only the price is refreshed; the price list and item number stay as stored.
        ''' </summary>
        Public Sub SetDataOnEntityInDb(properties As Models.Content, entityInDb As JalraTor.Models.imported_price)
            entityInDb.dec_price = Double.Parse(Replace(properties("Unit_Price"), ".", ","))
        End Sub
    End Class

    Public Class NavSalesPriceTemplateLines
        Inherits NavEndpoint

        ''' <summary>
        ''' The page size defaults to 10000, ten times the other defaults in this file.
        ''' </summary>
        Public Sub New(Optional itemsPerPage As Integer = 10000)
            ResourceName = "SalesPriceTemplateLines"
            MaxItemsPerPage = itemsPerPage
        End Sub

        ''' <summary>
        ''' Same as the item template mapping, except the number comes from Code and the amount from
        ''' Price.
        ''' </summary>
        Public Function MapToImportedPrice(int_company As Integer, properties As Models.Content) As JalraTor.Models.imported_price
            Return New JalraTor.Models.imported_price With {
                    .int_company = int_company,
                    .str_pricelist = properties("Template"),
                    .str_no = properties("Code"),
                    .dec_price = Double.Parse(Replace(properties("Price"), ".", ","))
            }
        End Function

        ''' <summary>
        ''' Only the price is refreshed from Price; the template and code stay as stored.
        ''' </summary>
        Public Sub SetDataOnEntityInDb(properties As Models.Content, entityInDb As JalraTor.Models.imported_price)
            entityInDb.dec_price = Double.Parse(Replace(properties("Price"), ".", ","))
        End Sub
    End Class

End Namespace
