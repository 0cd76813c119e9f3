''' <summary>
''' Holds a byte array with the company and document numbers stored beside it.
''' </summary>
Public Class imported_invoice_file
    Public Property id As Integer
    Public Property int_company As Nullable(Of Integer)
    Public Property int_documentno As Nullable(Of Integer)
    Public Property bin_invoice() As Byte()
End Class
