' Maps customer data from a Content property set onto imported_customer entities and prepares the
' start date and filter for a table sync. SetDataOnCustomerInDb overwrites an existing entity
' using the same field mapping that MapToImportedCustomer uses to build a new one, which also sets
' the company and customer number. GetFromDate picks the start date and, on a resync, first clears
' the company's deletable rows. GetFilterString turns that date into a Last_Date_Modified filter,
' or returns no filter on a resync.
Imports System.Data.SqlClient
Imports System.Web
Imports System.Xml.Serialization
Imports AlvoRix
Imports AlvoRix.NavRestApi
Imports JalraTor
Imports System.Web.Script.Serialization
Imports AlvoRix.Dynamics.Nav.Query.Clauses
Imports Melroro.IO
Imports OpenPop.Mime
Imports AlvoRix.Dynamics.Nav.Models
Imports AlvoRix.Dynamics.Nav.Query
Imports AlvoRix.Dynamics.Nav

Partial Module NavIntegration
    ''' <summary>
    ''' Company and str_no are left as they are, so the entity keeps its identity while the other
    ''' fields are overwritten.
    ''' </summary>
    Private Sub SetDataOnCustomerInDb(properties As Content, customerInDb As imported_customer)
        customerInDb.str_corporateno = properties("Registration_No")
        customerInDb.str_assigner = properties("Name")
        customerInDb.str_invoice_address1 = properties("Address")
        customerInDb.str_invoice_address2 = properties("Address_2")
        customerInDb.str_invoice_postcode = properties("Post_Code")
        customerInDb.str_invoice_city = properties("City")
        ' Phone, fax and mobile are blanked rather than mapped from properties.
        customerInDb.str_invoice_phone = ""
        customerInDb.str_pricelist = properties("Price_List")
        customerInDb.str_invoice_fax = ""
        customerInDb.str_invoice_mobile = ""
        customerInDb.str_invoice_email = properties("E_Mail")
        ' Only the exact posting group "BYGG" sets the flag to 1; any other value gives 0.
        customerInDb.int_buildservice = IIf(properties("VAT_Bus_Posting_Group") = "BYGG", 1, 0)
        customerInDb.str_paycond = properties("Payment_Terms_Code")
        customerInDb.str_vatno = properties("VAT_Registration_No")
        customerInDb.str_customer_category = properties("BusinessArea")
        customerInDb.str_bookkeeping_template = properties("Gen_Bus_Posting_Group")
        ' Any non-blank Blocked value marks the customer inactive; a value of only spaces counts
        ' as blank.
        customerInDb.int_inactive = IIf(properties("Blocked").Trim = "", 0, 1)
    End Sub

    Private Function MapToImportedCustomer(int_company As Integer, properties As Content) As imported_customer
        Return New imported_customer With {
            .int_company = int_company,
            .str_no = properties("No"),
            .str_corporateno = properties("Registration_No"),
            .str_assigner = properties("Name"),
            .str_invoice_address1 = properties("Address"),
            .str_invoice_address2 = properties("Address_2"),
            .str_invoice_postcode = properties("Post_Code"),
            .str_invoice_city = properties("City"),
            .str_invoice_phone = "",
            .str_pricelist = properties("Price_List"),
            .str_invoice_fax = "",
            .str_invoice_mobile = "",
            .str_invoice_email = properties("E_Mail"),
            .int_buildservice = IIf(properties("VAT_Bus_Posting_Group") = "BYGG", 1, 0),
            .str_paycond = properties("Payment_Terms_Code"),
            .str_vatno = properties("VAT_Registration_No"),
            .str_customer_category = properties("BusinessArea"),
            .str_bookkeeping_template = properties("Gen_Bus_Posting_Group"),
            .int_inactive = IIf(properties("Blocked").Trim = "", 0, 1)
        }
    End Function

    Private Function GetFilterString(resynk As Boolean, fromDate As Date) As String
        Dim filter As String = ""

        ' With resynk true the filter stays empty, so no date restriction applies.
        If Not resynk Then
            ' The window runs from one day before fromDate to one day after now, both as date-only
            ' strings, so changes on the last sync day and today fall inside despite time-of-day
            ' differences.
            filter = String.Format("Last_Date_Modified gt DateTime'{0}' and Last_Date_Modified lt DateTime'{1}'", fromDate.AddDays(-1).ToString("yyyy-MM-dd"), Date.Now.AddDays(1).ToString("yyyy-MM-dd"))
        End If

        Return filter
    End Function

    Private Function GetFromDate(table As String, lastSynkTime As Date, resynk As Boolean, int_company As Integer) As DateTime
        Dim fromDate = lastSynkTime

        If resynk Then
            log("resynk")

            ' The article table is never cleared; for other tables, only this company's rows whose
            ' int_nodelete is null or 0 are deleted.
            If table <> "article" Then
                Using conn As New SqlConnection(dsn)
                    Dim sql = String.Format("delete from {0} where isnull(int_nodelete, 0) = 0 and int_company = '{1}'", table, int_company)
                    conn.Open()
                    Dim cmd As New SqlCommand(sql, conn)
                    cmd.ExecuteNonQuery()
                End Using
            End If

            ' A fixed early date replaces the last sync time so that a resync reads every record.
            fromDate = DateTime.Parse("1980-01-02")
        End If

        Return fromDate
    End Function
End Module
