' The dispatcher's invoice-file import (resource type 175): the PDFs of a folder.
Partial Public Class DispatcherTests

    <Fact>
    Public Sub InvoiceFilePdfsAreStoredByNumberAndMovedToProcessed()
        Dim group = New Random().Next(100000, 900000)
        Dim company = CInt(Execute("insert into company (str_name) values ('Invoice file test'); select scope_identity()"))
        ' A folder named after the group, so runs of this test do not share files.
        Dim folder = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "inv-" & group)).FullName
        File.WriteAllText(Path.Combine(folder, "inv-1001.pdf"), "%PDF-1001")
        File.WriteAllText(Path.Combine(folder, "inv-1002.pdf"), "%PDF-1002")
        ' The folder is the row's only parameter.
        Dim config = InsertConfigRow(company, group, 175, Nothing, folder)
        RunDispatcherUntilCompleted(group, config, 30)

        For Each number In {1001, 1002}
            ' The number in a file name such as inv-1001.pdf becomes int_documentno, and the
            ' file's bytes go into bin_invoice.
            Dim stored = CType(Execute("select bin_invoice from imported_invoice_file where int_company = @p0 and int_documentno = @p1", company, number), Byte())
            Assert.Equal("%PDF-" & number, Text.Encoding.ASCII.GetString(stored))
            Assert.True(File.Exists(Path.Combine(folder, "processed", "inv-" & number & ".pdf")))
        Next
        ' Nothing is left at the top of the folder: both files moved to processed.
        Assert.Empty(Directory.GetFiles(folder))
    End Sub

End Class
