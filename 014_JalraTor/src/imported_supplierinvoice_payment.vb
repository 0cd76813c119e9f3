' Holds one record: a non-nullable integer id, nullable integers and a decimal sum, a payment date
' kept as text of at most 20 characters, and a one-character subtype.
Partial Public Class imported_supplierinvoice_payment
    Public Property id As Integer
    Public Property int_company As Nullable(Of Integer)
    Public Property dec_sum As Nullable(Of Decimal)
    Public Property int_documentno As Nullable(Of Integer)
    <System.ComponentModel.DataAnnotations.StringLength(20)> _
    Public Property time_payment_date As String
    Public Property int_nodelete As Nullable(Of Integer)
    Public Property int_rownum As Nullable(Of Integer)
    <System.ComponentModel.DataAnnotations.StringLength(1)> _
    Public Property str_subtype As String

End Class
