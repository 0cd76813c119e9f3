' Plain data class for an imported contact record with nullable numbers and timestamps. Its name,
' phone and email strings have StringLength limits that apply only during validation.
Imports System.ComponentModel.DataAnnotations

Public Class imported_contact

    Public Property id As Integer
    Public Property int_company As Nullable(Of Integer)
    Public Property int_contactid As Nullable(Of Integer)
    <StringLength(16)>
    Public Property str_customer_number As String
    <StringLength(50)>
    Public Property str_name As String
    <StringLength(20)>
    Public Property str_telephone As String
    <StringLength(20)>
    Public Property str_telephone2 As String
    <StringLength(20)>
    Public Property str_mobilephone As String
    <StringLength(70)>
    Public Property str_email As String
    ''' <summary>
    ''' str_notes allows up to 1000 characters, the largest limit in this class; a longer value
    ''' still assigns and only fails a validation pass.
    ''' </summary>
    <StringLength(1000)>
    Public Property str_notes As String
    Public Property time_created As Nullable(Of DateTime)
    Public Property time_modified As Nullable(Of DateTime)
    Public Property int_nodelete As Nullable(Of Integer)
    Public Property guid_id As Nullable(Of Guid)

End Class
