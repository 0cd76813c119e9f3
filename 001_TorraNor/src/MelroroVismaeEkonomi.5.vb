Imports System.Data.SqlClient
Imports System.Web
Imports Newtonsoft.Json

Partial Module MelroroVismaeEkonomi

    ' När artikel fritt från artikelregister har importerats till Melroro.
    Partial Public Class MelroroArticle
        Inherits Article
        ''' <summary>
        ''' Unit id that both ImportUpdateString and ImportInsertString write to the int_unit
        ''' column.
        ''' </summary>
        Public Property MelroroUnitId As Integer
        ''' <summary>
        ''' Category written as int_category on insert; reading ImportInsertString overwrites it
        ''' with VismaeEconomyAdapter.MelroroArticleGroup("group") each time, so a value set
        ''' beforehand is not kept.
        ''' </summary>
        Public Property categoryId As Integer

        Public ReadOnly Property ImportUpdateString As String
            Get
                ' Columns to overwrite on an existing article row; the name is cut to its first
                ' 255 characters, and Left returns the whole string when it is shorter.
                Dim setFieldsAndValues As New Dictionary(Of String, String) From {
                    {"str_name", MelroroCommon.toSQLstr(Left(Name, 255))},
                    {"int_unit", MelroroCommon.toSQLint(MelroroUnitId)}
                }

                ' The existing row is found by article number cut to 16 characters, so a
                ' 20-character number is matched by its first 16 characters only.
                Dim selectFieldsAndValues As New Dictionary(Of String, String) From {
                    {"str_no", MelroroCommon.toSQLstr(Left(Number, 16))}
                }

                ' The base overload gets the table name, the columns to set and the columns that
                ' pick the row.
                Return MyBase.ImportUpdateString("article", setFieldsAndValues, selectFieldsAndValues)
            End Get
        End Property

        ''' <summary>
        ''' Reading this property has side effects: it assigns categoryId and runs a query on conn2
        ''' through the shared reader rs2, so conn2 must be open and rs2 free.
        ''' </summary>
        Public ReadOnly Property ImportInsertString As String
            Get
                categoryId = VismaeEconomyAdapter.MelroroArticleGroup("group")

                Dim articletype As Integer = 0

                ' Looks up the default article type in meta_setting; when no row exists,
                ' articletype stays 0.
                MelroroCommon.rs2 = New SqlClient.SqlCommand("select str_value from meta_setting where str_property = 'default_article_type'", MelroroCommon.conn2).ExecuteReader
                If MelroroCommon.rs2.Read Then
                    ' The stored text is converted implicitly to Integer, so a non-numeric setting
                    ' value throws here.
                    articletype = MelroroCommon.rs2("str_value")
                End If
                ' Closing rs2 frees conn2, because a SqlConnection without multiple active result
                ' sets cannot run another command while a reader is open; CreateLink reuses rs2 on
                ' the same connection.
                MelroroCommon.rs2.Close()

                ' Unlike the update match, str_no is not truncated here. Prices, int_no,
                ' int_deleted and int_flags start at 0 and int_producttype at 2; the dictionary
                ' holds strings, so these numbers and Date.Now go in as their string form.
                Dim setFieldsAndValuesForInsert As New Dictionary(Of String, String) From {
                    {"str_no", MelroroCommon.toSQLstr(Me.Number)},
                    {"str_name", MelroroCommon.toSQLstr(Left(Name, 255))},
                    {"int_unit", MelroroCommon.toSQLint(MelroroUnitId)},
                    {"dec_pricebuy", 0},
                    {"dec_price", 0},
                    {"int_no", 0},
                    {"int_category", MelroroCommon.toSQLint(categoryId)},
                    {"int_producttype", 2},
                    {"time_created", Date.Now},
                    {"int_deleted", 0},
                    {"int_type", MelroroCommon.toSQLint(articletype)},
                    {"int_flags", 0}
                }

                Return MyBase.ImportInsertString("article", setFieldsAndValuesForInsert)
            End Get
        End Property

        ''' <summary>
        ''' Must run after the insert string has been executed, because it finds the new row by its
        ''' number. max(id) picks the highest id when several rows share that number.
        ''' </summary>
        Public Sub CreateLink()
            ' Hämta primärnyckel för artikeln som nyss lades in under numret (på adapterns egen anslutning) och sätt länk
            Dim articleId As Integer = 0
            Dim selectArticle As New SqlClient.SqlCommand("select max(id) from article where str_no = @str_no", MelroroCommon.conn2)
            selectArticle.Parameters.AddWithValue("@str_no", Me.Number)
            MelroroCommon.rs2 = selectArticle.ExecuteReader
            If MelroroCommon.rs2.Read Then
                articleId = MelroroCommon.rs2(0)
            End If
            MelroroCommon.rs2.Close()
            ' Writes the link row on conn2. The company comes from the current row of the shared
            ' reader rs1, so rs1 must be positioned on a company row. The article number is cut to
            ' 10 characters here.
            Dim sqlcommUpdate As New SqlClient.SqlCommand("insert into article_imported_link (int_company, str_imported_articleno, int_article) values (" & MelroroCommon.rs1("int_company") & ", " & "'" & MelroroCommon.toSQLstr(Left(Me.Number, 10)) & "', " & MelroroCommon.toSQLint(articleId) & ")", MelroroCommon.conn2)
            sqlcommUpdate.ExecuteNonQuery()
        End Sub

        ''' <summary>
        ''' Builds the relative API path with the date as yyyy-MM-dd and inactive articles excluded.
        ''' </summary>
        Public Shared Function GetRequestString(fromDate As Date) As String
            Dim dateString As String = fromDate.ToString("yyyy-MM-dd")
            Return "articles?changedFromDate=" & dateString & "&includeInactive=false"
        End Function

    End Class

    ''' <summary>
    ''' Ledger account from the API, imported into imported_account for the company in the current
    ''' rs1 row.
    ''' </summary>
    Public Class Account
        Inherits VismaeEkonomiObject
        Public Property Name As String
        Public Property Number As Integer
        Public Property VatCodeDescription As String
        Public Property FiscalYearId As Guid

        ''' <summary>
        ''' The integer Number is turned into text by Left, so account 1234567 becomes "123456" and
        ''' 3010 stays "3010".
        ''' </summary>
        Public ReadOnly Property ImportUpdateString As String
            Get
                Dim setFieldsAndValues As New Dictionary(Of String, String) From {
                    {"str_text", MelroroCommon.toSQLstr(Left(Name, 50))}
                }

                ' A row matches only when both the company from rs1 and the truncated account
                ' number match.
                Dim selectFieldsAndValues As New Dictionary(Of String, String) From {
                    {"int_company", MelroroCommon.rs1("int_company")},
                    {"str_number", MelroroCommon.toSQLstr(Left(Me.Number, 6))}
                }

                Return MyBase.ImportUpdateString("imported_account", setFieldsAndValues, selectFieldsAndValues)

            End Get
        End Property

        ''' <summary>
        ''' The insert uses the same truncations as the update (number 6, name 50), so an inserted
        ''' row is found again by the update match.
        ''' </summary>
        Public ReadOnly Property ImportInsertString As String
            Get
                Dim setFieldsAndValues As New Dictionary(Of String, String) From {
                    {"str_number", MelroroCommon.toSQLstr(Left(Me.Number, 6))},
                    {"str_text", MelroroCommon.toSQLstr(Left(Me.Name, 50))},
                    {"int_company", MelroroCommon.rs1("int_company")}
                }

                Return MyBase.ImportInsertString("imported_account", setFieldsAndValues)

            End Get
        End Property

        ''' <summary>
        ''' Path for one fiscal year's accounts, with the Guid in its default hyphenated form.
        ''' </summary>
        Public Shared Function GetRequestString(fiscalYearId As Guid) As String
            Return "accounts/" & fiscalYearId.ToString
        End Function

    End Class

    ''' <summary>
    ''' Data-only type with no import strings. It holds the account number for each sales case
    ''' together with its nested VatRate.
    ''' </summary>
    Public Class ArticleAccountCoding
        Public Property Id As Guid
        Public Property CompanyId As Guid
        Public Property Name As String
        Public Property Type As String
        Public Property TypeInternal As Integer
        Public Property SalesAccountNumber As Integer
        Public Property SalesNoVatAccountNumber As Integer
        Public Property SalesEgNoVatAccountNumber As Integer
        Public Property SalesEgAccountNumber As Integer
        Public Property SalesOutsideEgAccountNumber As Integer
        Public Property SalesEgThirdPartyAccountNumber As Integer
        Public Property SalesConstructionAccountNumber As Integer
        Public Property VatRate As VatRate
        Public Property IsActive As Boolean
        Public Property IsChangeable As Boolean
        Public Property IsWebShopPrefered As Boolean
        Public Property ChangedUtc As String
    End Class

    Public Class VatRate
        Public Property Id As Guid
        Public Property CountryCode As String
        Public Property Name As String
        Public Property Values As VatRateValue
        Public Property Type As String
        Public Property TypeInternal As Integer
    End Class

    Public Class VatRateValue
        Public Property Id As Guid
        Public Property VatRateId As Guid
        Public Property Value As Integer
        Public Property ValidFromDate As String
    End Class

    ''' <summary>
    ''' Cost center from the API. Its Items carry the import strings that write to
    ''' imported_profitcentre.
    ''' </summary>
    Public Class CostCenter
        Inherits VismaeEkonomiObject
        Public Property Name As String
        Public Property Number As Integer
        Public Property IsActive As Boolean
        Public Property Items As List(Of CostCenterItem)

        ''' <summary>
        ''' Returns the fixed relative path "costcenters".
        ''' </summary>
        Public Shared Function GetRequestString(fiscalYearId As Guid) As String
            Return "costcenters"
        End Function

    End Class

    ''' <summary>
    ''' Cost center item, imported as a row of imported_profitcentre keyed by short name, company
    ''' and Guid.
    ''' </summary>
    Public Class CostCenterItem
        Inherits VismaeEkonomiObject
        Public Property CostCenterId As Guid
        Public Property Id As Guid
        Public Property Name As String
        Public Property ShortName As String
        Public Property IsActive As Boolean

        ''' <summary>
        ''' JsonIgnore keeps this computed SQL text out of JSON serialization. Otherwise serializing
        ''' would call the getter, which reads rs1.
        ''' </summary>
        <JsonIgnore>
        Public ReadOnly Property ImportUpdateString As String
            Get
                Dim setFieldsAndValues As New Dictionary(Of String, String) From {
                    {"str_name", MelroroCommon.toSQLstr(Me.Name)}
                }

                ' All three values must match to pick the row. A changed ShortName or Id therefore
                ' finds no row to update.
                Dim selectFieldsAndValues As New Dictionary(Of String, String) From {
                    {"str_code", MelroroCommon.toSQLstr(Me.ShortName)},
                    {"int_company", rs1("int_company")},
                    {"guid_id", Me.Id.ToString}
                }

                Return MyBase.ImportUpdateString("imported_profitcentre", setFieldsAndValues, selectFieldsAndValues)

            End Get
        End Property

        <JsonIgnore>
        Public ReadOnly Property ImportInsertString As String
            Get
                ' The Guid is stored as text in guid_id. Name and ShortName are not truncated,
                ' unlike the article and account imports.
                Dim setFieldsAndValues As New Dictionary(Of String, String) From {
                    {"str_code", MelroroCommon.toSQLstr(ShortName)},
                    {"str_name", MelroroCommon.toSQLstr(Name)},
                    {"int_company", rs1("int_company")},
                    {"guid_id", Id.ToString}
                }

                Return MyBase.ImportInsertString("imported_profitcentre", setFieldsAndValues)
            End Get
        End Property


    End Class

    ' Klass för att hålla data från Vismae Ekonomi API Fakturautkast.
    Partial Public Class CustomerInvoiceDraft
        ''' <summary>
        ''' Data holder for an invoice draft. Rows and Persons carry the invoice lines and the
        ''' people linked to the ROT reduction fields above.
        ''' </summary>
        Public Property Id As Guid
        Public Property CustomerId As Guid
        Public Property RotReducedInvoicingType As String
        Public Property RotReducedInvoicingPropertyName As String
        Public Property RotReducedInvoicingOrgNumber As String
        Public Property RotReducedInvoicingAmount As Integer
        Public Property RotReducedInvoicingAutomaticDistribution As Boolean
        Public Property Rows As List(Of CustomerInvoiceDraftRow)
        Public Property Persons As List(Of SalesDocumentRotRutReductionPerson)
        Public Property YourReference As String
        Public Property OurReference As String
        Public Property InvoiceCustomerName As String
        Public Property InvoiceAddress1 As String
        Public Property InvoiceAddress2 As String
        Public Property InvoicePostalCode As String
        Public Property InvoiceCity As String
        Public Property InvoiceCountryCode As String
        Public Property DeliveryCustomerName As String
        Public Property DeliveryAddress1 As String
        Public Property DeliveryAddress2 As String
    End Class

End Module
