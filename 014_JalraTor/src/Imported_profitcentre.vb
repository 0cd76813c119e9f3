' Carries one imported profit centre as plain properties. Unlike the invoice dates, its created
' and modified times are typed as nullable Date, not as text.
Imports System.ComponentModel.DataAnnotations

Public Class imported_profitcentre
    Public Property id As Integer
    Public Property int_company As Nullable(Of Integer)
    <StringLength(6)>
    Public Property str_code As String
    <StringLength(255)>
    Public Property str_name As String
    Public Property time_created As Nullable(Of Date)
    Public Property time_modified As Nullable(Of Date)
    Public Property int_nodelete As Nullable(Of Integer)
    Public Property guid_id As Nullable(Of Guid)
End Class
