' Holds records of invoices, invoice rows, customer list entries and customers read from an
' accounting web service, with Newtonsoft attributes marking what JSON serialization skips. Each
' class's shared GetRequestString builds the relative resource path for fetching one record or a
' list of changed records. CustomerInvoice and Customer also turn their fields into SQL text for
' the imported_invoice and imported_customer tables. They do this by handing column-to-value
' dictionaries to builders on VismaeEkonomiObject. Both read the company from rs1("int_company")
' at the moment the text is built. Each pairs an update, keyed on company plus number, with an
' insert that carries those key columns and the same value columns.
Imports Melroro.Also
Imports Melroro.Also.EconomySynch
Imports Melroro.Also.FortnoxOverview
Imports Melroro.Also.FortnoxApi
Imports Melroro.Also.FortnoxApi.HttpApi
Imports System.Web.Script.Serialization
Imports Melroro.Also.MovingBonus
Imports AlvoRix
Imports Melroro.Also.EconomySynch.InvoicePayment
Imports Newtonsoft.Json

Partial Module MelroroVismaeEkonomi
    Partial Public Class CustomerInvoice
        Inherits VismaeEkonomiObject

        ''' <summary>
        ''' Builds the update statement for an existing imported_invoice row, matched on document
        ''' number and company. The text is rebuilt on every read, so it reflects the current
        ''' property values, and JsonIgnore keeps this computed text out of serialized JSON.
        ''' </summary>
        <JsonIgnore>
        Public ReadOnly Property ImportUpdateString As Object
            Get
                ' The invoice type comes from the sign of the total: -250 gives "K", while 0 or
                ' 250 gives "F", because only a strictly negative amount switches it. The same
                ' rule is repeated in ImportInsertString, and both copies must change together.
                Dim type = "F"
                If TotalAmount < 0 Then
                    type = "K"
                End If
                ' Values are turned into strings as they are added; TotalAmount goes through
                ' toSQLdec, so its decimals reach the statement with a point whatever the culture.
                ' Each column may appear only once; a repeated key makes the initializer throw.
                Dim updateData = New Dictionary(Of String, String) From {
                    {"time_invoicedate", InvoiceDate},
                    {"str_customername", toSQLstr(InvoiceCustomerName)},
                    {"str_invoicetype", type},
                    {"dec_sum", toSQLdec(TotalAmount)},
                    {"int_canceled", 0},
                    {"time_paid", ""}
                }

                ' The where-set pins one row per document number within a company. InvoiceNumber
                ' and the company value stay out of updateData, so an update never rewrites the
                ' key.
                Dim whereData = New Dictionary(Of String, String) From {
                    {"int_documentno", InvoiceNumber},
                    {"int_company", toSQLint(rs1("int_company"))}
                }
                ' The base's builder: this property shadows it, and Me. would call this property again.
                Return MyBase.ImportUpdateString("imported_invoice", updateData, whereData)
            End Get
        End Property

        ''' <summary>
        ''' Counterpart of ImportUpdateString for an invoice row that does not exist yet in
        ''' imported_invoice.
        ''' </summary>
        <JsonIgnore>
        Public ReadOnly Property ImportInsertString As Object
            Get
                Dim type = "F"
                If TotalAmount < 0 Then
                    type = "K"
                End If
                ' Holds the two where-columns followed by every update column with identical
                ' values. A column added to one property has to be added to the other, or inserted
                ' and updated rows will differ. Non-string values such as InvoiceNumber,
                ' InvoiceDate and 0 become strings through implicit conversion as the initializer
                ' runs.
                Dim insertData = New Dictionary(Of String, String) From {
                    {"int_documentno", InvoiceNumber},
                    {"int_company", toSQLint(rs1("int_company"))},
                    {"time_invoicedate", InvoiceDate},
                    {"str_customername", toSQLstr(InvoiceCustomerName)},
                    {"str_invoicetype", type},
                    {"dec_sum", toSQLdec(TotalAmount)},
                    {"int_canceled", 0},
                    {"time_paid", ""}
                }
                ' Only the table name and one dictionary go to the base, with no where-set, since
                ' an insert targets no existing row.
                Return MyBase.ImportInsertString("imported_invoice", insertData)
            End Get
        End Property

        ''' <summary>
        ''' Of the backing fields that follow, only _InvoiceNumber feeds the import strings.
        ''' Delivery, payment-term, email and customer-number values are carried but never written
        ''' to imported_invoice here.
        ''' </summary>
        Private _DeliveryAddress2 As String

        Private _DeliveryPostalCode As String

        Private _DeliveryCity As String

        Private _DeliveryCountryCode As String

        Private _DeliveryMethodName As String

        Private _DeliveryTermName As String

        Private _DeliveryMethodCode As String

        Private _DeliveryTermCode As String

        Private _CustomerIsPrivatePerson As Boolean

        Private _TermsOfPaymentId As Guid

        Private _CustomerEmail As String

        Private _InvoiceNumber As Integer

        Private _CustomerNumber As String

        Public Property DeliveryAddress2 As String
            Get
                Return _DeliveryAddress2
            End Get
            Set(value As String)
                _DeliveryAddress2 = value
            End Set
        End Property

        Public Property DeliveryPostalCode As String
            Get
                Return _DeliveryPostalCode
            End Get
            Set(value As String)
                _DeliveryPostalCode = value
            End Set
        End Property

        Public Property DeliveryCity As String
            Get
                Return _DeliveryCity
            End Get
            Set(value As String)
                _DeliveryCity = value
            End Set
        End Property

        Public Property DeliveryCountryCode As String
            Get
                Return _DeliveryCountryCode
            End Get
            Set(value As String)
                _DeliveryCountryCode = value
            End Set
        End Property

        Public Property DeliveryMethodName As String
            Get
                Return _DeliveryMethodName
            End Get
            Set(value As String)
                _DeliveryMethodName = value
            End Set
        End Property

        Public Property DeliveryTermName As String
            Get
                Return _DeliveryTermName
            End Get
            Set(value As String)
                _DeliveryTermName = value
            End Set
        End Property

        Public Property DeliveryMethodCode As String
            Get
                Return _DeliveryMethodCode
            End Get
            Set(value As String)
                _DeliveryMethodCode = value
            End Set
        End Property

        Public Property DeliveryTermCode As String
            Get
                Return _DeliveryTermCode
            End Get
            Set(value As String)
                _DeliveryTermCode = value
            End Set
        End Property

        Public Property CustomerIsPrivatePerson As Boolean
            Get
                Return _CustomerIsPrivatePerson
            End Get
            Set(value As Boolean)
                _CustomerIsPrivatePerson = value
            End Set
        End Property

        ''' <summary>
        ''' An unset value stays Guid.Empty, the default for the structure.
        ''' </summary>
        Public Property TermsOfPaymentId As Guid
            Get
                Return _TermsOfPaymentId
            End Get
            Set(value As Guid)
                _TermsOfPaymentId = value
            End Set
        End Property

        Public Property CustomerEmail As String
            Get
                Return _CustomerEmail
            End Get
            Set(value As String)
                _CustomerEmail = value
            End Set
        End Property

        ''' <summary>
        ''' Serves as int_documentno, the invoice half of the row key in both import strings. An
        ''' unset value of 0 is written as document number 0.
        ''' </summary>
        Public Property InvoiceNumber As Integer
            Get
                Return _InvoiceNumber
            End Get
            Set(value As Integer)
                _InvoiceNumber = value
            End Set
        End Property

        Public Property CustomerNumber As String
            Get
                Return _CustomerNumber
            End Get
            Set(value As String)
                _CustomerNumber = value
            End Set
        End Property

        ''' <summary>
        ''' Relative path for one invoice. Guid.ToString gives the hyphenated 36-character form, so
        ''' the result is "customerinvoices/" followed by five hex groups of 8, 4, 4, 4 and 12
        ''' characters.
        ''' </summary>
        Public Shared Function GetRequestString(invoiceId As Guid) As String
            Return "customerinvoices/" & invoiceId.ToString
        End Function
    End Class

    ''' <summary>
    ''' Plain data for one invoice line with no base class, so it has no import strings of its own.
    ''' The Guid cost-centre ids stay Guid.Empty when not set.
    ''' </summary>
    Public Class CustomerInvoiceRow

        Public Property ArticleNumber As String

        Public Property AmountNoVat As Double

        Public Property PercentVat As Double

        Public Property LineNumber As Integer

        Public Property IsTextRow As Boolean

        Public Property Text As String

        Public Property UnitPrice As Double

        Public Property DiscountPercentage As Double

        Public Property Quantity As Double

        Public Property IsWorkCost As Boolean

        Public Property IsVatFree As Boolean

        Public Property CostCenterItemId1 As Guid

        Public Property CostCenterItemId2 As Guid

        Public Property CostCenterItemId3 As Guid

    End Class

    ''' <summary>
    ''' Summary entry from the changed-customer list. Its Id is the Guid that
    ''' Customer.GetRequestString takes to fetch the full record.
    ''' </summary>
    Public Class CustomerListItem
        Inherits VismaeEkonomiObject

        Public Property Id As Guid

        Public Property CustomerNumber As String

        Public Property CorporateIdentityNumber As String

        Public Property Name As String

        Public Property Href As String

        Public Property IsActive As Boolean

        Public Property ModifiedUtc As String

        Public Property Email As String

        ''' <summary>
        ''' Only the date part of fromDate goes into the query, so calls at any hour of the same day
        ''' give the same path: "customerlistitems?changedFromDate=" plus the yyyy-MM-dd text plus
        ''' "&amp;includeInactive=false". The query always sends includeInactive=false.
        ''' </summary>
        Public Shared Function GetRequestString(fromDate As DateTime) As String
            Return "customerlistitems?changedFromDate=" & fromDate.ToString("yyyy-MM-dd") & "&includeInactive=false"
        End Function
    End Class

    Partial Public Class Customer
        Inherits VismaeEkonomiObject

        Public Property Id As Guid

        Public Property CustomerNumber As String

        Public Property CorporateIdentityNumber As String

        Public Property ContactPersonEmail As String

        Public Property ContactPersonMobile As String

        Public Property ContactPersonName As String

        Public Property ContactPersonPhone As String

        Public Property CurrencyCode As String

        Public Property GLN As String

        Public Property EmailAddress As String

        Public Property InvoiceAddress1 As String

        Public Property InvoiceAddress2 As String

        Public Property InvoiceCity As String

        Public Property InvoiceCountryCode As String

        Public Property InvoicePostalCode As String

        Public Property DeliveryCustomerName As String

        Public Property DeliveryAddress1 As String

        Public Property DeliveryAddress2 As String

        Public Property DeliveryCity As String

        Public Property DeliveryCountryCode As String

        Public Property DeliveryPostalCode As String

        Public Property DeliveryMethodId As Guid

        Public Property DeliveryTermId As Guid

        Public Property Name As String

        Public Property Note As String

        Public Property ReverseChargeOnConstructionServices As Boolean

        Public Property WebshopCustomerNumber As Integer

        Public Property MobilePhone As String

        Public Property Telephone As String

        Public Property TermsOfPaymentId As Guid

        ''' <summary>
        ''' Nested object carried alongside TermsOfPaymentId; neither appears in the import strings.
        ''' </summary>
        Public Property TermsOfPayment As TermsOfPayment

        Public Property VatNumber As String

        Public Property WwwAddress As String

        Public Property LastInvoiceDate As String

        Public Property IsPrivatePerson As Boolean

        Public Property ChangedUtc As String

#Region "Export/Import"

        ''' <summary>
        ''' Builds the update for an imported_customer row found by company and customer number.
        ''' Unlike the invoice version, it is typed String.
        ''' </summary>
        <JsonIgnore>
        Public ReadOnly Property ImportUpdateString As String
            Get
                ' Update-only columns, quoted by toSQLstr; guid_id is the service's own Id, which the
                ' invoice draft export (128) sends. Company and customer number stay out because they
                ' form the where-set. str_invoice_phone takes ContactPersonPhone, not Telephone.
                Dim updateData = New Dictionary(Of String, String) From {
                    {"str_corporateno", toSQLstr(CorporateIdentityNumber)},
                    {"str_assigner", toSQLstr(Name)},
                    {"str_invoice_address1", toSQLstr(InvoiceAddress1)},
                    {"str_invoice_address2", toSQLstr(InvoiceAddress2)},
                    {"str_invoice_postcode", toSQLstr(InvoicePostalCode)},
                    {"str_invoice_city", toSQLstr(InvoiceCity)},
                    {"str_invoice_phone", toSQLstr(ContactPersonPhone)},
                    {"str_invoice_mobile", toSQLstr(MobilePhone)},
                    {"str_invoice_email", toSQLstr(EmailAddress)},
                    {"guid_id", Id.ToString}
                }

                ' CustomerNumber passes through toSQLstr here exactly as in the insert, so the
                ' where-value and the stored value are built the same way and can match.
                Dim whereData = New Dictionary(Of String, String) From {
                    {"int_company", toSQLint(rs1("int_company"))},
                    {"str_no", toSQLstr(CustomerNumber)}
                }
                Return MyBase.ImportUpdateString("imported_customer", updateData, whereData)
            End Get
        End Property

        <JsonIgnore>
        Public ReadOnly Property ImportInsertString As String
            Get
                ' Where-columns come first, then the same ten update columns with the same
                ' sources. Keep both dictionaries in step when a column is added or its source
                ' changes. guid_id is the only string column not passed through toSQLstr;
                ' Id.ToString goes in as is.
                Dim insertData = New Dictionary(Of String, String) From {
                     {"int_company", toSQLint(rs1("int_company"))},
                     {"str_no", toSQLstr(CustomerNumber)},
                     {"str_corporateno", toSQLstr(CorporateIdentityNumber)},
                     {"str_assigner", toSQLstr(Name)},
                     {"str_invoice_address1", toSQLstr(InvoiceAddress1)},
                     {"str_invoice_address2", toSQLstr(InvoiceAddress2)},
                     {"str_invoice_postcode", toSQLstr(InvoicePostalCode)},
                     {"str_invoice_city", toSQLstr(InvoiceCity)},
                     {"str_invoice_phone", toSQLstr(ContactPersonPhone)},
                     {"str_invoice_mobile", toSQLstr(MobilePhone)},
                     {"str_invoice_email", toSQLstr(EmailAddress)},
                     {"guid_id", Id.ToString}
                 }
                ' Same base builder family as the update, given no where-set.
                Return MyBase.ImportInsertString("imported_customer", insertData)
            End Get
        End Property

#End Region

        ''' <summary>
        ''' Relative path for one full customer record, built from its Guid in the same hyphenated
        ''' form as the invoice path.
        ''' </summary>
        Public Shared Function GetRequestString(customerId As Guid) As String
            Return "customers/" & customerId.ToString
        End Function

    End Class

End Module
