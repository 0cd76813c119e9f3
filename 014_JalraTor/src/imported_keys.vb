' Carries one imported key record: two text values capped at 50 characters plus an optional Guid.
Imports System.ComponentModel.DataAnnotations

Public Class imported_keys
    Public Property id As Integer
    <StringLength(50)>
    Public Property key_id As String
    <StringLength(50)>
    Public Property rfid As String
    Public Property guid_id As Nullable(Of Guid)
End Class
