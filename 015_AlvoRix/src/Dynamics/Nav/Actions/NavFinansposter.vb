' Turns Finansposter entries into imported_voucher records, either as new rows through
' MapToImportedVoucher or by overwriting a stored row through SetDataOnEntryInDb. Both take the
' project numbers and project text from the caller rather than from the entry. Both parse Amount
' with the invariant culture, so a point is the decimal separator whatever the machine's culture.
Imports System.Globalization
Imports JalraTor
Imports AlvoRix.Dynamics.Nav.Models

Namespace Dynamics.Nav.Actions
    Public Class NavFinansposter
        Inherits NavEndpoint

        ''' <summary>
        ''' Page size defaults to 1000 and is stored in the inherited MaxItemsPerPage.
        ''' </summary>
        Public Sub New(Optional maxItemsPerPage As Integer = 1000)
            Me.ResourceName = "Finansposter"
            Me.MaxItemsPerPage = maxItemsPerPage
        End Sub

        Public Function MapToImportedVoucher(int_company As Integer, properties As Content, int_project0 As Integer, int_project1 As Integer, int_project2 As Integer, str_project As String) As imported_voucher
            Return New imported_voucher() With
            {
                .int_company = int_company,
                .int_documentno = properties("Document_No"),
                .time_date = Left(properties("Posting_Date"), 10),
                .str_info = properties("Description"),
                .dec_sum = Double.Parse(properties("Amount"), CultureInfo.InvariantCulture),
                .int_project0 = int_project0,
                .int_project1 = int_project1,
                .int_project2 = int_project2,
                .str_project = str_project,
                .int_row = properties("Entry_No"),
                .str_account_number = properties("G_L_Account_No")
            }
        End Function

        ''' <summary>
        ''' Rewrites every mapped field except int_company and int_documentno, so those two keep
        ''' their stored values; for example, Amount "-250.75" becomes -250.75.
        ''' </summary>
        Public Function SetDataOnEntryInDb(properties As Content, importedVoucher As imported_voucher, int_project0 As Integer, int_project1 As Integer, int_project2 As Integer, str_project As String) As String
            importedVoucher.time_date = Left(properties("Posting_Date"), 10)
            importedVoucher.str_info = properties("Description")
            importedVoucher.dec_sum = Double.Parse(properties("Amount"), CultureInfo.InvariantCulture)
            importedVoucher.int_project0 = int_project0
            importedVoucher.int_project1 = int_project1
            importedVoucher.int_project2 = int_project2
            importedVoucher.str_project = str_project
            importedVoucher.int_row = properties("Entry_No")
            importedVoucher.str_account_number = properties("G_L_Account_No")
        End Function

    End Class
End Namespace
