' Defines the data shapes for orders, order rows, order list items, units and vouchers, and turns
' each voucher into database statements for an imported_voucher table. A Voucher derives its type
' from its text. For each of its rows in order, it builds either an update keyed on id, type,
' company and row number, or an insert that carries the same keys as values, through the base
' VismaeEkonomiObject helpers. Both paths number rows from 1 and sign amounts the same way, so an
' insert and a later update address the same records.
Imports AlvoRix
Imports JalraTor
Imports System.ServiceModel
Imports System.Web
Imports System.Text.RegularExpressions
Imports MelroroCustomers

Partial Module MelroroVismaeEkonomi

    Partial Public Class Order
        Public Property EuThirdParty As Boolean
        Public Property CustomerIsPrivatePerson As Boolean
        Public Property OrderDate As String
        Public Property Status As String
        Public Property DeliveryDate As String
        Public Property Rows As OrderRow
        Public Property ShippedDateTime As String
        Public Property RotReducedInvoicingType As String
        Public Property Persons As SalesDocumentRotRutReductionPerson
        Public Property ReverseChargeOnConstructionServices As Boolean
    End Class

    Public Class OrderRow
        Public Property Lineinteger As Integer
        Public Property DeliveredQuantity As Integer
        Public Property ArticleId As Guid
        Public Property Articleinteger As String
        Public Property IsTextRow As Boolean
        Public Property Text As String
        Public Property UnitPrice As Integer
        Public Property DiscountPercentage As Integer
        Public Property Quantity As Integer
        Public Property IsWorkCost As Boolean
        Public Property IsVatFree As Boolean
        Public Property CostCenterItemId1 As Guid
        Public Property CostCenterItemId2 As Guid
        Public Property CostCenterItemId3 As Guid
    End Class

    Public Class OrderListItem
        Public Property Id As Guid
        Public Property Number As Integer
        Public Property CustomerName As String
        Public Property CustomerNumber As String
        Public Property Amount As Integer
        Public Property OrderDate As String
        Public Property DeliveryDate As String
        Public Property Status As String
        Public Property CurrencyCode As String
        Public Property Href As String
    End Class

    Public Class Unit
        Public Property Id As Guid
        Public Property Name As String
        Public Property Code As String
        Public Property Abbreviation As String
    End Class

    Partial Public Class Voucher
        Inherits MelroroVismaeEkonomi.VismaeEkonomiObject

        Public Property Id As Guid
        Public Property VoucherDate As String
        Public Property VoucherText As String
        Public Property Rows As List(Of VoucherRow)
        Public Property NumberAndNumberSeries As String

        ''' <summary>
        ''' The type is derived, not stored: "F" when VoucherText begins with "Kundfaktura",
        ''' otherwise "L", and any assigned value is discarded. VoucherText must not be Nothing,
        ''' since Regex.IsMatch throws on a null input.
        ''' </summary>
        Public Property Type As String
            Get
                Dim t = "L"

                If Regex.IsMatch(VoucherText, "^Kundfaktura") Then
                    t = "F"
                End If

                Return t
            End Get
            Set(value As String)
            End Set
        End Property

        ''' <summary>
        ''' Returns one update statement per voucher row. Rows must be set, and an empty Rows gives
        ''' an empty list.
        ''' </summary>
        Public ReadOnly Property ImportUpdateString As List(Of String)
            Get
                Dim dbstrings As New List(Of String)
                Dim multioutvoucherrowline As Integer = 1

                For Each row As VoucherRow In Rows

                    ' dec_sum is DebetAmount, or a credit row's CreditAmount as its negative. toSQLdec
                    ' writes it with a decimal point whatever the current culture.
                    Dim damount As Double = row.DebetAmount
                    ' A row with debit 0 and credit 250.5 writes -250.5. A row with debit 100
                    ' writes 100, and when both sides are nonzero the debit is used.
                    If row.CreditAmount > 0 And row.DebetAmount.Equals(0.0) Then
                        damount = -row.CreditAmount
                    End If

                    Dim dvoucherrowvalues As New Dictionary(Of String, String) From {
        {"time_date", VoucherDate},
        {"str_info", toSQLstr(VoucherText)},
        {"dec_sum", toSQLdec(damount)},
        {"int_project0", ""},
        {"int_project1", ""},
        {"int_project2", ""},
        {"str_account_number", row.AccountNumber},
        {"str_yearid", ""},
        {"int_deleted", ""},
        {"int_verification", ""}
        }

                    ' These columns identify the record to update, so int_row must follow the same
                    ' 1-based order of Rows that was used when the voucher was inserted.
                    Dim checkvalues As New Dictionary(Of String, String) From {
                        {"guid_id", Id.ToString},
                        {"str_type", Type},
                        {"int_company", rs1("int_company")},
                        {"int_row", multioutvoucherrowline.ToString}
                    }

                    dbstrings.Add(MyBase.ImportUpdateString("imported_voucher", dvoucherrowvalues, checkvalues))

                    multioutvoucherrowline += 1
                Next

                Return dbstrings
            End Get
        End Property
        ''' <summary>
        ''' Returns one insert statement per voucher row, with the identifying columns placed among
        ''' the values instead of being passed separately.
        ''' </summary>
        Public ReadOnly Property ImportInsertString As List(Of String)
            Get
                ''importerad data
                Dim dbstrings As New List(Of String)

                ' The row counter runs 1, 2, 3 in the order of Rows, matching the numbering the
                ' update path uses as its key.
                Dim multioutvoucherrowline As Integer = 1

                For Each row As VoucherRow In Rows

                    ' Uses the same sign rule as the update path, so inserted and updated sums
                    ' agree.
                    Dim damount As Double = row.DebetAmount
                    If row.CreditAmount > 0 And row.DebetAmount.Equals(0.0) Then
                        damount = -row.CreditAmount
                    End If

                    Dim dvoucherrowvalues As New Dictionary(Of String, String) From {
        {"int_documentno", ""},
        {"guid_id", Id.ToString},
        {"str_type", Type},
        {"int_company", rs1("int_company")},
        {"time_date", VoucherDate},
        {"str_info", toSQLstr(VoucherText)},
        {"dec_sum", toSQLdec(damount)},
        {"int_row", multioutvoucherrowline},
        {"int_project0", ""},
        {"int_project1", ""},
        {"int_project2", ""},
        {"str_account_number", row.AccountNumber},
        {"str_yearid", ""},
        {"int_deleted", ""},
        {"int_verification", ""}
        }

                    ' The base class builds the statement text from the table name and this
                    ' column-to-value map.
                    dbstrings.Add(MyBase.ImportInsertString("imported_voucher", dvoucherrowvalues))

                    multioutvoucherrowline += 1
                Next

                Return dbstrings

            End Get
        End Property

    End Class

    ''' <summary>
    ''' One line of a voucher. A positive CreditAmount becomes the amount only when DebetAmount is
    ''' exactly zero.
    ''' </summary>
    Public Class VoucherRow
        Public Property AccountNumber As Integer
        Public Property DebetAmount As Double
        Public Property CreditAmount As Double
        Public Property Text As String
        Public Property CostCenterItemId1 As Guid
        Public Property CostCenterItemId2 As Guid
        Public Property CostCenterItemId3 As Guid
    End Class
End Module
