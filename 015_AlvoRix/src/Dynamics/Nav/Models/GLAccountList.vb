' Defines plain property bags for general ledger account data. GLAccountList carries the full set
' of account fields, and GL_Account carries only number, name, blocked flag and ETag.
Imports System.Xml.Serialization

Namespace Dynamics.Nav.Models

    Friend Class GLAccountList

        Public Property No As String

        Public Property Name As String

        Public Property Search_Name As String

        Public Property Account_Type As String

        Public Property Global_Dimension_1_Code As String

        Public Property Global_Dimension_2_Code As String

        Public Property Income_Balance As String

        Public Property Debit_Credit As String

        Public Property No_2 As String

        ''' <summary>
        ''' Blocked and Direct_Posting are value types, so they read False when no value is set.
        ''' </summary>
        Public Property Blocked As Boolean

        Public Property Direct_Posting As Boolean

        ''' <summary>
        ''' An unset date reads as Date.MinValue, and the Decimal amounts below read as 0, so a
        ''' missing value cannot be told apart from a real zero.
        ''' </summary>
        Public Property Last_Date_Modified As Date

        Public Property Balance_at_Date As Decimal

        Public Property Net_Change As Decimal

        Public Property Totaling As String

        Public Property Balance As Decimal

        Public Property Gen_Posting_Type As String

        Public Property Gen_Bus_Posting_Group As String

        Public Property Gen_Prod_Posting_Group As String

        Public Property VAT_Bus_Posting_Group As String

        Public Property VAT_Prod_Posting_Group As String

        Public Property Business_Unit_Filter As String

        Public Property Global_Dimension_1_Filter As String

        Public Property Global_Dimension_2_Filter As String

        Public Property Date_Filter As String

        Public Property ETag As String


    End Class

    Friend Class GL_Account

        Public Property No As String

        Public Property Name As String

        Public Property Blocked As Boolean

        Public Property ETag As String

    End Class

End Namespace
