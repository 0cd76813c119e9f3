Partial Public Class imported_voucher
    ''' <summary>
    ''' Nullable, so a missing value stays Nothing instead of becoming 0.
    ''' </summary>
    Public Property int_documentno As Nullable(Of Integer)
    <System.ComponentModel.DataAnnotations.StringLength(60)> _
    Public Property str_type As String
    Public Property int_company As Nullable(Of Integer)
    <System.ComponentModel.DataAnnotations.StringLength(50)> _
    Public Property time_date As String
    <System.ComponentModel.DataAnnotations.StringLength(500)> _
    Public Property str_info As String
    Public Property dec_sum As Nullable(Of Decimal)
    Public Property int_project0 As Nullable(Of Integer)
    Public Property int_project1 As Nullable(Of Integer)
    Public Property int_project2 As Nullable(Of Integer)
    ''' <summary>
    ''' Has no length attribute, so validation sets no maximum here, unlike the neighbouring text
    ''' fields.
    ''' </summary>
    Public Property str_project As String
    ''' <summary>
    ''' Capped at 2 characters, the tightest length limit in the class.
    ''' </summary>
    <System.ComponentModel.DataAnnotations.StringLength(2)> _
    Public Property str_yearid As String
    Public Property int_verification As Nullable(Of Integer)
    Public Property int_row As Nullable(Of Integer)
    Public Property int_nodelete As Nullable(Of Integer)
    ''' <summary>
    ''' Unlike every other numeric property, this one is not Nullable, so it holds 0 until assigned.
    ''' </summary>
    Public Property id As Integer
    ''' <summary>
    ''' Validation rejects values longer than 6 characters, and shorter values pass.
    ''' </summary>
    <System.ComponentModel.DataAnnotations.StringLength(6)> _
    Public Property str_account_number As String
    Public Property int_deleted As Nullable(Of Integer)
    Public Property guid_id As Nullable(Of Guid)

End Class
