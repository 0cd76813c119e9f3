' The dispatcher's general file import (193): each line of a Windows-1252 file updates the row with its key or
' inserts one, and the file moves to processed, also one whose name has no extension.
Partial Public Class DispatcherTests

    <Fact>
    Public Sub GeneralImportUpdatesOrInsertsARowPerLineAndMovesTheFile()
        Dim group = New Random().Next(100000, 900000)
        Dim folder = NewFolder("")
        ' Written in Windows-1252, so å and ö are single bytes. The first line is a header, and
        ' the prices use a decimal comma, with 12,50 expected to be stored as 12.5.
        File.WriteAllText(Path.Combine(folder, "art.txt"), $"Nr;Namn;Pris{vbCrLf}G{group}-1;Kabel å;12,50{vbCrLf}G{group}-2;Rör;3{vbCrLf}", Text.Encoding.GetEncoding(1252))
        ' The first number already exists with name "old" and category 1, so its line must update
        ' that row while the second line inserts a new one.
        Execute("insert into article (str_no, str_name, int_category) values (@p0, 'old', 1)", $"G{group}-1")
        ' Parameters: table article keyed by str_no, the folder and mask, "1" (this file has a
        ' header line; the next test gives "0" and no header), then an empty one. After that come
        ' int_category=7, applied to each row, and the line template mapping fields to columns.
        Dim config = InsertConfigRow(0, group, 193, Nothing, "article", "str_no", folder, "*.txt", "1", "", "int_category=7", "%%str_no%%;%%str_name%%;%%dec_price%%")
        RunDispatcherUntilCompleted(group, config, 60)
        ' An empty str_syncerror means the run stored no error.
        Assert.Equal("", Execute("select str_syncerror from external_sync_config where id = @p0", config))
        Assert.Equal(2, CInt(Execute("select count(*) from article where str_no like @p0", $"G{group}-%")))
        ' The existing row now has the file's name, price and the fixed category 7.
        Assert.Equal("Kabel å", Execute("select str_name from article where str_no = @p0 and dec_price = 12.5 and int_category = 7", $"G{group}-1"))
        Assert.Equal("Rör", Execute("select str_name from article where str_no = @p0 and dec_price = 3 and int_category = 7", $"G{group}-2"))
        Assert.Equal({"art.txt"}, Directory.GetFiles(Path.Combine(folder, "processed")).Select(AddressOf Path.GetFileName))
    End Sub

    <Fact>
    Public Sub GeneralImportTakesAFileWithoutAnExtension()
        Dim group = New Random().Next(100000, 900000)
        Dim folder = NewFolder("")
        ' A file name with no extension, matched by giving the full name as the mask.
        File.WriteAllText(Path.Combine(folder, "ARTIKLAR"), $"G{group}-1;Kabel{vbCrLf}", Text.Encoding.GetEncoding(1252))
        Dim config = InsertConfigRow(0, group, 193, Nothing, "article", "str_no", folder, "ARTIKLAR", "0", "", "", "%%str_no%%;%%str_name%%")
        RunDispatcherUntilCompleted(group, config, 60)
        Assert.Equal("", Execute("select str_syncerror from external_sync_config where id = @p0", config))
        Assert.Equal("Kabel", Execute("select str_name from article where str_no = @p0", $"G{group}-1"))
        Assert.Equal({"ARTIKLAR"}, Directory.GetFiles(Path.Combine(folder, "processed")).Select(AddressOf Path.GetFileName))
    End Sub

End Class
