' Holds one imported project record as plain auto-properties with no behaviour of its own. Each
' StringLength attribute sets a maximum length that DataAnnotations validation checks. The numeric
' and date fields are Nullable, so a missing value stays distinct from zero.
Imports System.ComponentModel.DataAnnotations

Public Class imported_project
    ''' <summary>
    ''' id is a plain Integer, so a record that was never assigned an id holds 0, not Nothing.
    ''' </summary>
    Public Property id() As Integer
    Public Property int_company() As Nullable(Of Integer)
    ''' <summary>
    ''' StringLength lets Nothing pass and fails only on strings longer than the limit, here 10
    ''' characters.
    ''' </summary>
    <StringLength(10)>
    Public Property str_code_of_project() As String
    <StringLength(50)>
    Public Property str_name() As String
    ''' <summary>
    ''' The beginning, end and closure dates are stored as text of at most 20 characters, so nothing
    ''' here parses or checks them as dates, unlike time_created below.
    ''' </summary>
    <StringLength(20)>
    Public Property str_date_of_beginning() As String
    <StringLength(20)>
    Public Property str_date_of_end() As String
    <StringLength(20)>
    Public Property str_date_of_closure() As String
    <StringLength(20)>
    Public Property str_responsible_of_project() As String
    <StringLength(16)>
    Public Property str_customer_number() As String
    <StringLength(50)>
    Public Property str_customer_name() As String
    <StringLength(16)>
    Public Property str_our_order_number() As String
    <StringLength(25)>
    Public Property str_customer_order_number() As String
    <StringLength(20)>
    Public Property str_customer_reference_name() As String
    <StringLength(20)>
    Public Property str_telephone() As String
    <StringLength(20)>
    Public Property str_fax() As String
    <StringLength(35)>
    Public Property str_note_about_workplace() As String
    <StringLength(35)>
    Public Property str_note_about_workplace2() As String
    <StringLength(60)>
    Public Property str_note1() As String
    <StringLength(60)>
    Public Property str_note2() As String
    <StringLength(60)>
    Public Property str_note3() As String
    <StringLength(60)>
    Public Property str_note4() As String
    <StringLength(8)>
    Public Property str_chart_of_accounts_type() As String
    ''' <summary>
    ''' int_closed and int_nodelete are nullable, so Nothing, 0 and any other number are separate
    ''' states for code that reads them.
    ''' </summary>
    Public Property int_closed() As Nullable(Of Integer)
    Public Property time_created() As Nullable(Of Date)
    Public Property time_modified() As Nullable(Of Date)
    Public Property int_nodelete() As Nullable(Of Integer)
    Public Property guid_id() As Nullable(Of Guid)
End Class
