' The CSV files that the Symbrio integration reads and writes.
Public Class CsvSerializerTests

    Public Class Line
        Public Property Name As String
        Public Property Qty As Integer
        ''' <summary>
        ''' Because of CsvIgnore, Note is neither written nor read, so it comes back as Nothing
        ''' after a round trip.
        ''' </summary>
        <CsvIgnore>
        Public Property Note As String
    End Class

    Private Shared Function NewSerializer() As CsvSerializer(Of Line)
        ' A separator inside a value is written as the replacement, which keeps the field from
        ' splitting into two columns.
        Return New CsvSerializer(Of Line) With {.Separator = ";"c, .Replacement = ","}
    End Function

    <Fact>
    Public Sub WritesSortedColumnsAndReadsThemBack()
        Dim data As IList(Of Line) = New List(Of Line) From {
            New Line With {.Name = "Rör; 22 mm", .Qty = 3, .Note = "x"},
            New Line With {.Name = Nothing, .Qty = 0}}
        Dim stream As IO.Stream = New MemoryStream()
        NewSerializer().Serialize(stream, data)
        Dim written = System.Text.Encoding.UTF8.GetString(DirectCast(stream, MemoryStream).ToArray())
        ' Columns come in name order, the semicolon in the name becomes a comma, Nothing is
        ' written as an empty field and no line break follows the last line; TrimStart drops a
        ' byte order mark if one was written.
        Assert.Equal("Name;Qty" & Environment.NewLine & "Rör, 22 mm;3" & Environment.NewLine & ";0", written.TrimStart(ChrW(&HFEFF)))

        Dim back = NewSerializer().Deserialize(New MemoryStream(System.Text.Encoding.UTF8.GetBytes(written)))
        Assert.Equal(2, back.Count)
        ' Reading turns the comma back into the semicolon.
        Assert.Equal("Rör; 22 mm", back(0).Name)
        Assert.Equal(3, back(0).Qty)
        Assert.Null(back(0).Note)
    End Sub

    <Fact>
    Public Sub WithoutAHeaderWritesOnlyTheLinesAndReadsThemBack()
        ' False writes no header line, and the same serializer then reads the single data line
        ' back.
        Dim serializer = New CsvSerializer(Of Line)(False) With {.Separator = ";"c, .Replacement = ","}
        Dim stream As IO.Stream = New MemoryStream()
        serializer.Serialize(stream, New List(Of Line) From {New Line With {.Name = "a", .Qty = 1}})
        Dim back = serializer.Deserialize(New MemoryStream(DirectCast(stream, MemoryStream).ToArray()))
        Assert.Equal(1, back.Count)
        Assert.Equal(1, back(0).Qty)
    End Sub

    <Fact>
    Public Sub AnEmptyLineIsAFormatError()
        Dim csv = "Name;Qty" & Environment.NewLine & "a;1" & Environment.NewLine & Environment.NewLine & "b;2"
        Dim ex = Assert.Throws(Of InvalidCsvFormatException)(Function() NewSerializer().Deserialize(New MemoryStream(System.Text.Encoding.UTF8.GetBytes(csv))))
        ' The empty line follows the header and one data line, and the test expects it to be
        ' reported as line number 1.
        Assert.Contains("line number: 1", ex.Message)
    End Sub

End Class
