' Converts lists of objects to and from delimited text, using reflection to pick and order each
' column by property name, plus plain data classes for account lines. CsvSerializer builds its
' property list once in the constructor. Serialize and Deserialize both rely on that list, so a
' file written with a header reads back by matching header names to properties. Separator and
' Replacement must be set before either call, because cell text is escaped and unescaped with
' them.
Imports System.ComponentModel
Imports System.Reflection
Imports System.Reflection.BindingFlags

Partial Public Module SymbrioIntegration
    Partial Public Class SymbrioAccountLine
        Public Property AuthorizerEmail As String
        Public Property AuthorizerPlCode As String
        Public Property AccountRef As SymbrioAccountRef
    End Class
Public Class SymbrioAccountRef
    Public Property Reference As String
    ''' <summary>
    ''' XmlSerializer writes AccountType as an attribute on the element rather than as a child
    ''' element.
    ''' </summary>
    <Xml.Serialization.XmlAttribute>
    Public Property AccountType As String
End Class
Public Class CsvSerializer(Of T As {Class, New})
    Public Sub New()
        Me.New(True)
    End Sub
    Public Sub New(hasHeader As Boolean)
        ' Properties marked CsvIgnore are skipped, and sorting by name fixes the column order used
        ' by both the header and each row.
        Properties = GetType(T) _
            .GetProperties(Instance Or [Public] Or GetProperty Or SetProperty) _
            .Where(Function(a) a.GetCustomAttribute(Of CsvIgnoreAttribute) Is Nothing) _
            .OrderBy(Function(a) a.Name) _
            .Select(Function(a) a).ToList
        FileHasHeader = hasHeader
    End Sub
    Public Property Separator As Char
    ''' <summary>
    ''' Stands in for the separator inside cell text. With Separator ";" and Replacement "|", the
    ''' value "a;b" is written as "a|b" and read back as "a;b".
    ''' </summary>
    Public Property Replacement As String
    Public Property Properties As List(Of System.Reflection.PropertyInfo)
    Public Property FileHasHeader As Boolean
    Private Function GetHeader() As String
        Dim Attributes = Properties _
            .Select(Function(a) a.Name) _
            .ToArray
        Return String.Join(Separator.ToString, Attributes)
    End Function
    Public Sub Serialize(ByRef stream As System.IO.Stream, ByRef data As IList(Of T))
        Dim OutPut As New Text.StringBuilder
        Dim Line As New List(Of String)
        If FileHasHeader Then OutPut.AppendLine(GetHeader)
        For Each instance As T In data
            Line.Clear()
            For Each Prop In Properties
                Dim tmpValue = Prop.GetValue(instance)
                ' A Nothing value becomes an empty cell, and other values use their ToString text.
                tmpValue = If(tmpValue Is Nothing, "", tmpValue.ToString.Replace(Separator.ToString, Replacement))
                Line.Add(tmpValue)
            Next
            OutPut.AppendLine(String.Join(Separator.ToString, Line.ToArray))
        Next

        Using writer As New IO.StreamWriter(stream)
            ' Dropping the final line break means reading it back finds no empty last line, which
            ' Deserialize would reject. Disposing the writer also closes the caller's stream.
            writer.Write(OutPut.ToString(0, Math.Max(0, OutPut.Length - Environment.NewLine.Length)))
        End Using
    End Sub
    Public Function Deserialize(stream As System.IO.Stream) As IList(Of T)
        Dim Header As String()
        Dim Lines As String()
        Try
            Using reader As New IO.StreamReader(stream)
                If FileHasHeader Then
                    Header = reader.ReadLine.Split(Separator)
                Else
                    ' Without a header line, columns are assumed to follow the sorted property
                    ' order.
                    Header = GetHeader.Split(Separator)
                End If
                Dim Rest = reader.ReadToEnd
                ' An empty remainder yields no rows instead of one empty line that would be
                ' rejected below.
                Lines = If(Rest.Length = 0, New String() {}, Rest.Split({Environment.NewLine}, StringSplitOptions.None))
            End Using
        Catch ex As Exception
            Throw New InvalidCsvFormatException("The CSV File is Invalid. Se Inner Exception for more information", ex)
        End Try
        Dim Results As New List(Of T)
        Dim cLine As String()

        For lineNumber As Integer = 0 To Lines.Length - 1
            If String.IsNullOrWhiteSpace(Lines(lineNumber)) Then
                ' The reported number is the zero-based row index, counted after the header.
                Throw New InvalidCsvFormatException(String.Format("Error: Empty line at line number: {0}", lineNumber))
            End If
            cLine = Lines(lineNumber).Split(Separator)
            Dim NewInstance = Activator.CreateInstance(Of T)()
            For i = 0 To cLine.Length - 1
                ' Cells map to headers by position, so a header's names may come in any order that
                ' matches the properties.
                Dim IsHeader = Header(i)
                Dim CellValue = cLine(i)
                CellValue = CellValue.Replace(Replacement, Separator.ToString)
                ' First throws if a header name matches no property.
                Dim Prop = Properties.First(Function(a) a.Name = IsHeader)
                ' The property type's TypeDescriptor converter parses the text, for example "42"
                ' into an Integer.
                Dim CValue = TypeDescriptor.GetConverter(Prop.PropertyType).ConvertFrom(CellValue)
                Prop.SetValue(NewInstance, CValue)
            Next
            Results.Add(NewInstance)
        Next
        Return Results
    End Function
End Class
Public Class CsvIgnoreAttribute : Inherits System.Attribute
End Class
Public Class InvalidCsvFormatException : Inherits System.Exception
    Public Sub New()
    End Sub
    Public Sub New(message As String)
        MyBase.New(message)
    End Sub
    Public Sub New(message As String, inner As Exception)
        MyBase.New(message, inner)
    End Sub
End Class
End Module
