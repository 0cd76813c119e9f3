' Holds the header of one imported EDI note. It carries supplier text, references, timestamps and
' several optional integer links. Each integer and date is Nullable, and each text field is capped
' at 255 characters.
Imports System.ComponentModel.DataAnnotations

Partial Public Class imported_edinote
    ''' <summary>
    ''' imported_edinote_line.int_edinote has this id's type, but no navigation property here joins
    ''' the two classes.
    ''' </summary>
    Public Property id As Integer
    Public Property int_company As Nullable(Of Integer)
    <StringLength(255)>
    Public Property str_suppliername As String
    Public Property time_date As Nullable(Of Date)
    <StringLength(255)>
    Public Property str_reference As String
    <StringLength(255)>
    Public Property str_ordermarking As String
    <StringLength(255)>
    Public Property str_ordernumber As String
    Public Property time_created As Nullable(Of Date)
    Public Property int_resourcetype As Nullable(Of Integer)
    Public Property int_resource As Nullable(Of Integer)
    Public Property int_salesman As Nullable(Of Integer)
    ''' <summary>
    ''' time_imported is kept separately from time_created, and either one can be Nothing on its
    ''' own.
    ''' </summary>
    Public Property time_imported As Nullable(Of Date)
    Public Property int_status As Nullable(Of Integer)
    Public Property int_supplier As Nullable(Of Integer)
    Public Property int_workorder As Nullable(Of Integer)
    ''' <summary>
    ''' The three project slots are independent nullable integers, so any combination of them may be
    ''' set.
    ''' </summary>
    Public Property int_project0 As Nullable(Of Integer)
    Public Property int_project1 As Nullable(Of Integer)
    Public Property int_project2 As Nullable(Of Integer)

End Class
