' Holds one synchronisation configuration record as a plain data class with no behaviour of its
' own. Every value is an auto-implemented public property, so the class computes, checks and
' orders nothing. Length limits exist only as DataAnnotations StringLength attributes. They take
' effect when a validator, or a framework that reads them, inspects the object, not when a
' property is assigned.
Imports System.ComponentModel.DataAnnotations

Public Class external_sync_config

    ''' <summary>
    ''' id is the only non-nullable Integer, so a new instance starts at 0 rather than Nothing.
    ''' Every other number and timestamp is Nullable, which keeps "unset" distinct from zero.
    ''' </summary>
    Public Property id As Integer
    Public Property int_company As Nullable(Of Integer)
    Public Property int_resourcetype As Nullable(Of Integer)
    Public Property int_status As Nullable(Of Integer)
    Public Property int_activity As Nullable(Of Integer)
    Public Property time_sync As Nullable(Of DateTime)
    ''' <summary>
    ''' Assigning a longer string succeeds; the 50-character limit is reported only by validation,
    ''' for example Validator.TryValidateObject with validateAllProperties set to True.
    ''' </summary>
    <StringLength(50)>
    Public Property str_synckey As String
    <StringLength(255)>
    Public Property str_parameter1 As String
    Public Property int_group As Nullable(Of Integer)
    <StringLength(255)>
    Public Property str_name As String
    <StringLength(255)>
    Public Property str_parameter2 As String
    <StringLength(255)>
    Public Property str_parameter3 As String
    <StringLength(255)>
    Public Property str_parameter4 As String
    <StringLength(255)>
    Public Property str_parameter5 As String
    <StringLength(255)>
    Public Property str_parameter6 As String
    ''' <summary>
    ''' str_parameter7, str_parameter8, str_metadata and str_syncerror carry no StringLength, so no
    ''' maximum length is declared for them.
    ''' </summary>
    Public Property str_parameter7 As String
    Public Property str_parameter8 As String
    Public Property int_priority As Nullable(Of Integer)
    Public Property time_created As Nullable(Of DateTime)
    Public Property time_modified As Nullable(Of DateTime)
    Public Property time_lastrun As Nullable(Of DateTime)
    Public Property int_interval As Nullable(Of Integer)
    ''' <summary>
    ''' These four time_ values are strings capped at five characters rather than DateTime values,
    ''' so any conversion to a time of day happens outside this class.
    ''' </summary>
    <StringLength(5)>
    Public Property time_startafter As String
    <StringLength(5)>
    Public Property time_startbefore As String
    <StringLength(5)>
    Public Property time_resyncafter As String
    <StringLength(5)>
    Public Property time_resyncbefore As String
    Public Property int_resyncinterval As Nullable(Of Integer)
    Public Property time_lastresync As Nullable(Of DateTime)
    <StringLength(255)>
    Public Property str_parameter9 As String
    <StringLength(255)>
    Public Property str_parameter10 As String
    Public Property time_lastruncompleted As Nullable(Of DateTime)
    Public Property int_total_units As Nullable(Of Integer)
    Public Property int_processed_units As Nullable(Of Integer)
    <StringLength(255)>
    Public Property str_parameter11 As String
    Public Property int_weekdays As Nullable(Of Integer)
    Public Property str_metadata As String
    <StringLength(255)>
    Public Property str_parameter12 As String
    <StringLength(255)>
    Public Property str_parameter13 As String
    <StringLength(255)>
    Public Property str_parameter14 As String
    <StringLength(255)>
    Public Property str_parameter15 As String
    <StringLength(255)>
    Public Property str_parameter16 As String
    <StringLength(255)>
    Public Property str_parameter17 As String
    <StringLength(255)>
    Public Property str_parameter18 As String
    <StringLength(255)>
    Public Property str_parameter19 As String
    <StringLength(255)>
    Public Property str_parameter20 As String
    Public Property str_syncerror As String

End Class
