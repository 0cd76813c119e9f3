' Holds supplier invoice, invoice draft, row and supplier list records, most likely filled from
' JSON, since Newtonsoft.Json attributes keep the computed properties out of serialisation. Only
' SupplierInvoices has behaviour. It turns a few of its fields into an update or an insert for the
' "imported_supplierinvoice" table, built through helpers inherited from VismaeEkonomiObject. Both
' statements take the company from MelroroCommon.rs1("int_company") at the moment the property is
' read, so that value must be set first. Rows, VAT, currency and giro fields are carried but never
' written by these statements.
Partial Module MelroroVismaeEkonomi

    ''' <summary>
    ''' Dates stay as strings, and InvoiceDate reaches the SQL values exactly as it was received.
    ''' </summary>
    Public Class SupplierInvoices : Inherits VismaeEkonomiObject

        Public Property Id As Guid
        Public Property SupplierId As Guid
        Public Property BankAccountId As Guid
        Public Property InvoiceDate As String
        Public Property PaymentDate As String
        Public Property DueDate As String
        Public Property InvoiceNumber As String
        Public Property TotalAmount As Double
        Public Property Vat As Double
        Public Property VatHigh As Double
        Public Property VatMedium As Double
        Public Property VatLow As Double
        Public Property IsCreditInvoice As Boolean
        Public Property CurrencyCode As String
        Public Property CurrencyRate As Double
        Public Property OcrNumber As String
        Public Property Message As String
        Public Property PlusGiroNumber As String
        Public Property BankGiroNumber As String
        Public Property Rows As List(Of SupplierInvoiceRow)
        Public Property SupplierName As String
        Public Property SupplierNumber As String

        ''' <summary>
        ''' JsonIgnore keeps this computed statement out of any JSON written from the object.
        ''' </summary>
        <Newtonsoft.Json.JsonIgnore>
        Public ReadOnly Property ImportUpdateString As String
            Get
                ' The type letter follows the sign of TotalAmount, not IsCreditInvoice. For
                ' example, -150.0 gives "K", while 0 and 150.0 give "F".
                Dim _InvoiceType As String = "F"
                If TotalAmount < 0 Then
                    _InvoiceType = "K"
                End If

                ' The dictionary holds strings; toSQLdec gives TotalAmount's decimals a point
                ' whatever the current culture.
                Dim sValuePairs As New Dictionary(Of String, String) From {
                    {"time_supplierinvoicedate", InvoiceDate},
                    {"str_suppliername", MelroroCommon.toSQLstr(SupplierName)},
                    {"str_supplierinvoicetype", _InvoiceType},
                    {"dec_sum", MelroroCommon.toSQLdec(TotalAmount)},
                    {"str_supplierinvoiceno", MelroroCommon.toSQLstr(InvoiceNumber)}
                }

                ' The row is found by its invoice number and company.
                Dim wValuePairs As New Dictionary(Of String, String) From {
                    {"str_supplierinvoiceno", MelroroCommon.toSQLstr(InvoiceNumber)},
                    {"int_company", MelroroCommon.toSQLint(MelroroCommon.rs1("int_company"))}
                }

                ' The base helper gets the table name, the values to set and the columns that pick
                ' the row. Company appears only in the match, so an update never changes it.
                Return MyBase.ImportUpdateString("imported_supplierinvoice", sValuePairs, wValuePairs)
            End Get
        End Property

        ''' <summary>
        ''' Overloads lets this parameterless property share its name with the inherited member that
        ''' takes a table and values. The call at the end of the getter resolves to that inherited
        ''' version, not back to this property.
        ''' </summary>
        <Newtonsoft.Json.JsonIgnore>
        Public Overloads ReadOnly Property ImportInsertString As String
            Get
                ' This sign rule repeats the one in ImportUpdateString, so a change to either must
                ' be made in both.
                Dim _InvoiceType As String = "F"
                If TotalAmount < 0 Then
                    _InvoiceType = "K"
                End If
                ' Unlike the update, the insert names the company as a column because there is no
                ' match clause. int_documentno is passed as an empty string.
                Dim sValuePairs As New Dictionary(Of String, String) From {
                    {"int_documentno", ""},
                    {"time_supplierinvoicedate", InvoiceDate},
                    {"str_suppliername", MelroroCommon.toSQLstr(SupplierName)},
                    {"str_supplierinvoicetype", _InvoiceType},
                    {"dec_sum", MelroroCommon.toSQLdec(TotalAmount)},
                    {"str_supplierinvoiceno", MelroroCommon.toSQLstr(InvoiceNumber)},
                    {"int_company", MelroroCommon.toSQLint(MelroroCommon.rs1("int_company"))}
                }
                Return Me.ImportInsertString("imported_supplierinvoice", sValuePairs)
            End Get
        End Property

    End Class

    ''' <summary>
    ''' One accounting line of a supplier invoice, holding a debit or credit amount against an
    ''' account number. Neither SQL statement reads it.
    ''' </summary>
    Public Class SupplierInvoiceRow : Inherits VismaeEkonomiObject
        Public Property Id As Guid
        Public Property AccountNumber As Integer
        Public Property VatCodeId As Guid
        Public Property CostCenterItemId1 As Guid
        Public Property CostCenterItemId2 As Guid
        Public Property CostCenterItemId3 As Guid
        Public Property DebetAmount As Double
        Public Property CreditAmount As Double
        Public Property LineNumber As Integer

    End Class

    ''' <summary>
    ''' Shares the invoice fields, but has no giro numbers and no SQL properties, so drafts are only
    ''' carried as data.
    ''' </summary>
    Public Class SupplierInvoiceDraft : Inherits VismaeEkonomiObject
        Public Property Id As Guid
        Public Property SupplierId As Guid
        Public Property BankAccountId As Guid
        Public Property InvoiceDate As String
        Public Property PaymentDate As String
        Public Property DueDate As String
        Public Property InvoiceNumber As String
        Public Property TotalAmount As Double
        Public Property Vat As Double
        Public Property VatHigh As Double
        Public Property VatMedium As Double
        Public Property VatLow As Double
        Public Property IsCreditInvoice As Boolean
        Public Property CurrencyCode As String
        Public Property CurrencyRate As Double
        Public Property OcrNumber As String
        Public Property Message As String
        Public Property Rows As List(Of SupplierInvoiceDraftRow)
        Public Property SupplierName As String
        Public Property SupplierNumber As String
    End Class

    ''' <summary>
    ''' Has the same shape as SupplierInvoiceRow but is a separate type, so draft rows cannot be
    ''' placed in an invoice's Rows list.
    ''' </summary>
    Public Class SupplierInvoiceDraftRow : Inherits VismaeEkonomiObject
        Public Property Id As Guid
        Public Property AccountNumber As Integer
        Public Property VatCodeId As Guid
        Public Property CostCenterItemId1 As Guid
        Public Property CostCenterItemId2 As Guid
        Public Property CostCenterItemId3 As Guid
        Public Property DebetAmount As Double
        Public Property CreditAmount As Double
        Public Property LineNumber As Integer
    End Class

    ''' <summary>
    ''' A summary of one supplier, holding its number, payment details and contact data.
    ''' </summary>
    Public Class SupplierListItem : Inherits VismaeEkonomiObject
        Public Property Id As Guid
        Public Property SupplierNumber As String
        Public Property BankgiroNumber As String
        Public Property PlusgiroNumber As String
        Public Property BankAccountNumber As String
        Public Property EmailAddress As String
        Public Property CorporateIdentityNumber As String
        Public Property CountryCode As String
        Public Property BankIban As String
        Public Property BankBic As String
        Public Property BankBban As String
        Public Property BankCode As String
        Public Property BankCountryCode As String
        ''' <summary>
        ''' ModifiedUtc and Href are kept as plain strings, with no date parsing.
        ''' </summary>
        Public Property ModifiedUtc As String
        Public Property Href As String
    End Class

End Module
