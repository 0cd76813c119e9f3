' Plain data holder for one detailed vendor ledger entry. It has only auto-properties and no
' validation or behaviour, so each value stays exactly as the code filling it assigns it.
Namespace Dynamics.Nav.Models
    Friend Class DetailedVendorLedgerEntries
        Public Property Entry_No() As Integer
        Public Property Vendor_Ledger_Entry_No() As Integer
        Public Property Entry_Type() As String

        ' Bolagets bokföringsdatum för transaktionen.
        Public Property Posting_Date() As Date
        Public Property Document_Type() As String
        Public Property Document_No() As String

        ''' <summary>
        ''' Beloppet i utländsk valuta
        ''' </summary>
        Public Property Amount() As Decimal

        ''' <summary>
        ''' Beloppet i SEK
        ''' </summary>
        Public Property Amount_LCY() As Decimal
        Public Property Vendor_No() As String
        Public Property Currency_Code() As String
        Public Property User_ID() As String
        Public Property Source_Code() As String
        Public Property Transaction_No() As Integer
        Public Property Journal_Batch_Name() As String
        ''' <summary>
        ''' Date is a value type, so an unset due date reads as Date.MinValue rather than Nothing.
        ''' </summary>
        Public Property Initial_Entry_Due_Date() As Date
        Public Property Initial_Document_Type() As String
        Public Property Applied_Vend_Ledger_Entry_No() As Integer
        Public Property Unapplied() As Boolean
        ''' <summary>
        ''' An unset Integer reads as 0, so an entry that was never unapplied looks the same here as
        ''' one pointing at entry number 0.
        ''' </summary>
        Public Property Unapplied_by_Entry_No() As Integer
        Public Property Application_No() As Integer
        Public Property ETag() As String
    End Class
End Namespace
