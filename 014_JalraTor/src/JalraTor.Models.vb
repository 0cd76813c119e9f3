' Data class linking imported article numbers, capped at 16 characters by validation, to optional
' company and article ids.
Imports System.ComponentModel.DataAnnotations

Public Class article_imported_link 
    Public Property id As Integer
    Public Property int_company As Integer?
    <StringLength(16)> Public Property str_imported_articleno As String
    Public Property int_article As Integer?
    <StringLength(16)> Public Property str_imported_salaryarticleno As String
End Class
