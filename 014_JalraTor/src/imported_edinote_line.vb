' Holds one line of an imported EDI note. It stores article text, a nullable quantity, a price, a
' discount and integer flags.
Imports System.ComponentModel.DataAnnotations

Partial Public Class imported_edinote_line
    Public Property id As Integer
    ''' <summary>
    ''' This is only an integer value; nothing in the class enforces that it matches an existing
    ''' note id.
    ''' </summary>
    Public Property int_edinote As Nullable(Of Integer)
    <StringLength(255)>
    Public Property str_article_no As String
    <StringLength(255)>
    Public Property str_name As String
    Public Property dec_quantity As Nullable(Of Decimal)
    Public Property dec_pricebuy As Nullable(Of Decimal)
    ''' <summary>
    ''' str_unit allows at most 10 characters, the tightest limit in this class.
    ''' </summary>
    <StringLength(10)>
    Public Property str_unit As String
    Public Property int_exclude As Nullable(Of Integer)
    Public Property int_nocost As Nullable(Of Integer)
    Public Property dec_discount As Nullable(Of Decimal)
    Public Property int_summaryextra As Nullable(Of Integer)
End Class
