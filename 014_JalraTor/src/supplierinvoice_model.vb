' Holds one row pairing a supplier id of at most 50 characters with an unlimited index string and
' the nullable values int_n and int_step.
Imports System.ComponentModel.DataAnnotations
Imports System.Web
Public Class supplierinvoice_model
    Public Property id As Int32
    <StringLength(50)>
    Public Property str_supplier_id As String
    Public Property str_index As String
    Public Property int_n As Nullable(Of Int32)
    Public Property int_step As Nullable(Of Int32)


End Class
