Namespace Dynamics.Nav.Models
    ''' <summary>
    ''' Model of a detailed customer ledger entry. Property names keep the service's underscore
    ''' field names. ETag holds the record's version token for concurrency checks.
    ''' </summary>
    Friend Class DetailedCustomerLedgerEntries
        ''' <summary>
        ''' Friend limits the class to its own assembly. The Integer, Decimal, DateTime and Boolean
        ''' properties start at 0, False or Date.MinValue until set. Unlike the String properties,
        ''' they cannot hold Nothing to mark an absent value.
        ''' </summary>
        Public Property Entry_No As Integer
        Public Property Cust_Ledger_Entry_No As Integer
        Public Property Entry_Type As String
        Public Property Posting_Date As DateTime
        Public Property Document_Type As String
        Public Property Document_No As String
        ''' <summary>
        ''' Decimal keeps money amounts exact, with no binary floating-point rounding.
        ''' </summary>
        Public Property Amount As Decimal
        Public Property Amount_LCY As Decimal
        Public Property Customer_No As String
        Public Property Currency_Code As String
        Public Property User_ID As String
        Public Property Source_Code As String
        Public Property Transaction_No As Integer
        Public Property Journal_Batch_Name As String
        Public Property Reason_Code As String
        ''' <summary>
        ''' The debit and credit amounts are independent properties. Nothing here keeps them
        ''' consistent with Amount or Amount_LCY.
        ''' </summary>
        Public Property Debit_Amount As Decimal
        Public Property Credit_Amount As Decimal
        Public Property Debit_Amount_LCY As Decimal
        Public Property Credit_Amount_LCY As Decimal
        ''' <summary>
        ''' An unset due date equals Date.MinValue, the same value the project import treats as no
        ''' end date.
        ''' </summary>
        Public Property Initial_Entry_Due_Date As DateTime
        Public Property Initial_Entry_Global_Dim_1 As String
        Public Property Initial_Entry_Global_Dim_2 As String
        Public Property Initial_Document_Type As String
        Public Property Applied_Cust_Ledger_Entry_No As Integer
        Public Property Unapplied As Boolean
        Public Property Unapplied_by_Entry_No As Integer
        Public Property Application_No As Integer
        ''' <summary>
        ''' The token is stored as given, with no parsing or validation.
        ''' </summary>
        Public Property ETag As String
    End Class
End Namespace
