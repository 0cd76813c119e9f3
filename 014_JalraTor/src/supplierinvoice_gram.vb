' Holds one row linking the text in str_ngram to a nullable invoice id, a supplier number of at
' most 16 characters and a field name of at most 50.
Imports System.ComponentModel.DataAnnotations
Imports System.Web
Public Class supplierinvoice_gram
    Public Property id As Int32
    Public Property int_supplierinvoice As Nullable(Of Int32)
    <StringLength(16)>
    Public Property str_supplier_number As String
    <StringLength(50)>
    Public Property str_field As String
    ''' <summary>
    ''' Unlike its neighbours, str_ngram has no StringLength, so validation sets no length limit on
    ''' it.
    ''' </summary>
    Public Property str_ngram As String
    Public Property int_processed As Nullable(Of Int32)
    Public Property int_n As Nullable(Of Int32)
    Public Property int_step As Nullable(Of Int32)


End Class
