' Holds the object shapes for records read as JSON from an accounting web API, plus the step that
' turns a supplier into SQL text for a local imported_supplier table. A Suppliers instance is
' filled by deserialization, then ImportInsertString or ImportUpdateString maps a subset of its
' properties to column names and hands those dictionaries to the VismaeEkonomiObject base, which
' produces the statement. TermsOfPayment supplies the relative request path for fetching one term
' by id. Order, DeliveryMethod, DeliveryTerm and FiscalYear are plain data holders with no
' behavior here.
Imports System.ServiceModel
Imports JalraTor
Imports Newtonsoft.Json
Imports System.Security.Cryptography
Imports AlvoRix
Imports System.Net.Http
Imports Melroro.EmailSender

Partial Module MelroroVismaeEkonomi

    Partial Public Class Suppliers
        Inherits VismaeEkonomiObject


        ''' <summary>
        ''' Id becomes guid_id in both statements. Together with SupplierNumber and the company
        ''' value, it identifies the row an update targets.
        ''' </summary>
        Public Property Id As Guid

        Public Property SupplierNumber As String

        Public Property Address1 As String

        Public Property Address2 As String

        Public Property AutomaticPaymentService As Boolean

        ''' <summary>
        ''' The bank properties from SupplierBankAccountNumber through SupplierBankName are
        ''' deserialized, but none of them is written to either SQL statement. Storing one means
        ''' adding its column to both dictionaries below.
        ''' </summary>
        Public Property SupplierBankAccountNumber As String

        Public Property SupplierBankBban As String

        Public Property SupplierBankBic As String

        Public Property SupplierBankCode As String

        Public Property SupplierBankCountryCode As String

        Public Property SupplierBankgiroNumber As String

        Public Property SupplierBankIban As String

        Public Property SupplierBankName As String

        Public Property City As String

        Public Property ContactPersonEmail As String

        Public Property ContactPersonMobile As String

        Public Property ContactPersonName As String

        Public Property ContactPersonPhone As String

        Public Property CorporateIdentityNumber As String

        Public Property CountryCode As String

        ''' <summary>
        ''' CreatedUtc and ModifiedUtc stay as the raw strings received, and nothing here parses
        ''' them into dates.
        ''' </summary>
        Public Property CreatedUtc As String

        Public Property CurrencyCode As String

        Public Property EmailAddress As String

        Public Property MobilePhone As String

        Public Property ModifiedUtc As String

        Public Property Name As String

        Public Property Note As String

        Public Property SupplierPlusgiroNumber As String

        Public Property PostalCode As String

        Public Property Telephone As String

        Public Property TermsOfPaymentId As Guid

        Public Property WwwAddress As String

        Public Property BankFeeCode As String

        Public Property PayFromBankAccountId As Guid

        Public Property ForeignPaymentCodeId As Guid

        Public Property UsesPaymentReferenceNumbers As Boolean

        Public Property IsActive As Boolean

        ''' <summary>
        ''' The str_telephone column is filled from ContactPersonPhone rather than Telephone, and
        ''' str_telephone2 from MobilePhone. ImportInsertString uses the same mapping, so a change
        ''' to one must be mirrored in the other.
        ''' </summary>
        <JsonIgnore>
        Public ReadOnly Property ImportUpdateString(TermsOfPayments As List(Of TermsOfPayment)) As Object
            Get
                ' Columns an update may overwrite, quoted by toSQLstr. guid_id and str_number are left
                ' out because they pick the row in where_part rather than being changed.
                Dim partial_update_part As New Dictionary(Of String, String) From {
                {"str_organisation_number", toSQLstr(CorporateIdentityNumber)},
                {"str_bgiro", toSQLstr(SupplierBankgiroNumber)},
                {"str_pgiro", toSQLstr(SupplierPlusgiroNumber)},
                {"str_telephone", toSQLstr(ContactPersonPhone)},
                {"str_telephone2", toSQLstr(MobilePhone)},
                {"str_name", toSQLstr(Name)},
                {"str_our_customer_number", ""},
                {"str_mailing_address", toSQLstr(Address1)},
                {"str_mailing_address2", toSQLstr(Address2)},
                {"str_zipcode", toSQLstr(PostalCode)},
                {"str_city", toSQLstr(City)},
                {"str_code_of_terms_of_payment", ""},
                {"int_ocr_supplier", ""},
                {"str_document", ""},
                {"str_www", ""},
                {"str_email", toSQLstr(EmailAddress)},
                {"str_preacct", ""}
            }
                ' Id.ToString gives the hyphenated 36-character form and is not passed through
                ' toSQLstr, unlike the supplier number. int_company is taken from rs1 as it
                ' stands.
                Dim where_part As New Dictionary(Of String, String) From {
                {"guid_id", Id.ToString},
                {"str_number", toSQLstr(SupplierNumber)},
                {"int_company", rs1("int_company")}
            }

                ' The table name, the set columns and the key columns all go to the base class,
                ' which builds the returned update statement from them.
                Return MyBase.ImportUpdateString("imported_supplier", partial_update_part, where_part)
            End Get
        End Property

        Public ReadOnly Property ImportInsertString(TermsOfPayments As List(Of TermsOfPayment)) As Object
            Get
                ' The insert columns are exactly the 17 update columns plus the 3 key columns of
                ' where_part, 20 in all. As a result, a row inserted here can later be matched by
                ' ImportUpdateString on guid_id, str_number and int_company.
                Dim insert_part As New Dictionary(Of String, String) From {
                {"guid_id", Id.ToString},
                {"str_number", toSQLstr(SupplierNumber)},
                {"str_organisation_number", toSQLstr(CorporateIdentityNumber)},
                {"str_bgiro", toSQLstr(SupplierBankgiroNumber)},
                {"str_pgiro", toSQLstr(SupplierPlusgiroNumber)},
                {"str_telephone", toSQLstr(ContactPersonPhone)},
                {"str_telephone2", toSQLstr(MobilePhone)},
                {"str_name", toSQLstr(Name)},
                {"str_our_customer_number", ""},
                {"str_mailing_address", toSQLstr(Address1)},
                {"str_mailing_address2", toSQLstr(Address2)},
                {"str_zipcode", toSQLstr(PostalCode)},
                {"str_city", toSQLstr(City)},
                {"str_code_of_terms_of_payment", ""},
                {"int_ocr_supplier", ""},
                {"str_document", ""},
                {"str_www", ""},
                {"str_email", toSQLstr(EmailAddress)},
                {"int_company", rs1("int_company")},
                {"str_preacct", ""}
            }

                ' Only the table name and the single column dictionary are passed, since an insert
                ' needs no key filter.
                Return MyBase.ImportInsertString("imported_supplier", insert_part)
            End Get
        End Property

    End Class

    ''' <summary>
    ''' https://apiexamples.vismaonline.com/api-v2-guide/#terms-of-payment
    ''' </summary>
    Public Class TermsOfPayment

        Public Property Id As Guid

        Public Property Name As String

        Public Property NameEnglish As String

        Public Property NumberOfDays As Integer

        Public Property TermsOfPaymentTypeId As Integer

        Public Property TermsOfPaymentTypeText As String

        ''' <summary>
        ''' The result is termsofpayment/ followed by the id in Guid's default lowercase, hyphenated
        ''' 36-character form, with no leading slash and no query string.
        ''' </summary>
        Public Shared Function GetRequestString(id As Guid) As String
            Return "termsofpayment" & "/" & id.ToString
        End Function

    End Class

    Public Class DeliveryMethod

        Public Property Name As String

        Public Property Code As String

        Public Property Id As Guid

    End Class

    Public Class DeliveryTerm

        Public Property Name As String

        Public Property Code As String
    End Class

    Public Class FiscalYear

        Public Property Id As Guid
        ''' <summary>
        ''' StartDate and EndDate are kept as received strings, so any comparison between fiscal
        ''' years must parse them first.
        ''' </summary>
        Public Property StartDate As String
        Public Property EndDate As String

    End Class

    Partial Public Class Order

        Public Property Id As Guid

        Public Property Amount As Integer

        Public Property CustomerId As Guid

        Public Property CurrencyCode As String

        Public Property VatAmount As Integer

        Public Property RoundingsAmount As Integer

        Public Property DeliveredAmount As Integer

        Public Property DeliveredVatAmount As Integer

        Public Property DeliveredRoundingsAmount As Integer

        ''' <summary>
        ''' The Delivery* and Invoice* groups hold two separate addresses for the order, and nothing
        ''' here copies one into the other.
        ''' </summary>
        Public Property DeliveryCustomerName As String
        Public Property DeliveryAddress1 As String

        Public Property DeliveryAddress2 As String

        Public Property DeliveryPostalCode As String

        Public Property DeliveryCity As String

        Public Property DeliveryCountryCode As String

        Public Property YourReference As String

        Public Property OurReference As String

        Public Property InvoiceAddress1 As String

        Public Property InvoiceAddress2 As String

        Public Property InvoiceCity As String

        Public Property InvoiceCountryCode As String

        Public Property InvoiceCustomerName As String

        Public Property InvoicePostalCode As String

        ''' <summary>
        ''' These four properties carry the Name and Code of a delivery method and a delivery term
        ''' flat on the order, rather than as DeliveryMethod or DeliveryTerm objects.
        ''' </summary>
        Public Property DeliveryMethodName As String

        Public Property DeliveryMethodCode As String

        Public Property DeliveryTermName As String

        Public Property DeliveryTermCode As String

    End Class


End Module
