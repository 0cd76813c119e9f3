' Stores a property name and a description, each capped at 255 characters, plus an unbounded text
' value, an optional integer field type, and optional created and modified times.
Partial Public Class meta_setting
    Public Property id As Integer
    <System.ComponentModel.DataAnnotations.StringLength(255)> _
    Public Property str_property As String
    Public Property str_value As String
    Public Property time_created As Nullable(Of Date)
    Public Property time_modified As Nullable(Of Date)
    Public Property int_fieldtype As Nullable(Of Integer)
    <System.ComponentModel.DataAnnotations.StringLength(255)> _
    Public Property str_description As String

End Class
