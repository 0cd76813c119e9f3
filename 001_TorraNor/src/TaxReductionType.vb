''' <summary>
''' Describes a tax reduction type by id, names, type, subtype and active flag.
''' </summary>
Public Class TaxReductionType
    Public Id As String
    Public Name As String
    Public Type As String
    Public SubType As String
    Public Active As Boolean
    Public TaxName As String
End Class
