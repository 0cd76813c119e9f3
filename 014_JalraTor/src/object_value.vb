' Holds one value record whose int_property, int_no, int_sort and int_parent integers are all
' nullable, so any of them may be unset. Strings are capped by StringLength at 50, 255 or 4000
' characters, str_xmldata has no limit, and both timestamps are optional.
Partial Public Class object_value
    Public Property id As Integer
    Public Property int_property As Nullable(Of Integer)
    Public Property int_no As Nullable(Of Integer)
    <System.ComponentModel.DataAnnotations.StringLength(255)> _
    Public Property str_name As String
    <System.ComponentModel.DataAnnotations.StringLength(50)> _
    Public Property str_cssclass As String
    Public Property int_sort As Nullable(Of Integer)
    Public Property int_parent As Nullable(Of Integer)
    <System.ComponentModel.DataAnnotations.StringLength(4000)> _
    Public Property str_parameter As String
    <System.ComponentModel.DataAnnotations.StringLength(50)> _
    Public Property str_access As String
    Public Property time_created As Nullable(Of Date)
    Public Property time_modified As Nullable(Of Date)
    <System.ComponentModel.DataAnnotations.StringLength(50)> _
    Public Property str_icon As String
    Public Property str_xmldata As String

End Class
