' Holds one supplier record as an integer id plus identifying and contact strings, each with a
' 100-character StringLength limit.
Imports System.ComponentModel.DataAnnotations
Imports System.Web
Public Class supplier_fraud_list
    Public Property id As Int32
    ''' <summary>
    ''' StringLength is only checked when a DataAnnotations validator runs; assigning a longer value
    ''' directly raises no error.
    ''' </summary>
    <StringLength(100)>
    Public Property str_supplier_name As String
    <StringLength(100)>
    Public Property str_supplier_company_name As String
    <StringLength(100)>
    Public Property str_organisation_number As String
    <StringLength(100)>
    Public Property str_bgiro As String
    <StringLength(100)>
    Public Property str_pgiro As String
    <StringLength(100)>
    Public Property str_zip_city As String
    <StringLength(100)>
    Public Property str_mailing_address As String
    <StringLength(100)>
    Public Property str_telephone As String
    <StringLength(100)>
    Public Property str_fax As String

End Class
