' Builds an imported_voucher from a general ledger entry and adds a voucher type and a document
' number that depend on the entry's source code; the project values come from the caller.
Imports JalraTor
Imports AlvoRix.Dynamics.Nav.Models

Namespace Dynamics.Nav.Actions
    Public Class NavGeneralLedgerEntries
        Inherits NavEndpoint

        Public Sub New(Optional maxItemsPerPage As Integer = 1000)
            Me.ResourceName = "GeneralLedgerEntries"
            Me.MaxItemsPerPage = maxItemsPerPage
        End Sub

        Public Function MapToImportedVoucher(int_company As Integer, properties As Content, int_project0 As Integer, int_project1 As Integer, int_project2 As Integer, str_project As String) As imported_voucher
            Dim lngDocumentNo As Integer = 0
            Dim strType As String = ""
            ' Source_Code "SALG" gives type "F" and "KJØP" gives "L", and each keeps Document_No;
            ' any other code leaves document number 0 and an empty type.
            If properties("Source_Code") = "SALG" Then
                lngDocumentNo = properties("Document_No")
                strType = "F"
            End If
            If properties("Source_Code") = "KJØP" Then
                lngDocumentNo = properties("Document_No")
                strType = "L"
            End If

            ' Description is cut to 500 characters. Amount has its point swapped for a comma and
            ' is parsed with the current culture, so "1234.50" is read as "1234,50" and the result
            ' depends on that culture's separators.
            Return New imported_voucher() With
            {
                .int_company = int_company,
                .int_row = properties("Entry_No"),
                .int_verification = properties("Transaction_No"),
                .str_account_number = properties("G_L_Account_No"),
                .time_date = Left(properties("Posting_Date"), 10),
                .str_info = Left(properties("Description"), 500),
                .dec_sum = Double.Parse(Replace(properties("Amount"), ".", ",")),
                .int_project0 = int_project0,
                .int_project1 = int_project1,
                .int_project2 = int_project2,
                .str_project = str_project,
                .str_type = strType,
                .int_documentno = lngDocumentNo,
                .int_deleted = 0
            }
        End Function

    End Class
End Namespace
