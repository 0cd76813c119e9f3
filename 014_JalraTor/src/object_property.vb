' Describes a field through name, display name, table and type strings capped at 50 characters, a
' field string up to 255, two unbounded parameter strings and a nullable sort position; the
' StringLength limits only apply when validation runs.
Partial Public Class object_property
    Public Property id As Integer
    <System.ComponentModel.DataAnnotations.StringLength(50)> _
    Public Property str_name As String
    <System.ComponentModel.DataAnnotations.StringLength(50)> _
    Public Property str_displayname As String
    <System.ComponentModel.DataAnnotations.StringLength(50)> _
    Public Property str_table As String
    <System.ComponentModel.DataAnnotations.StringLength(255)> _
    Public Property str_field As String
    <System.ComponentModel.DataAnnotations.StringLength(50)> _
    Public Property str_fieldtype As String
    Public Property str_parameterdefinition As String
    Public Property str_propertyparameter As String
    Public Property int_propertysort As Nullable(Of Integer)

End Class
