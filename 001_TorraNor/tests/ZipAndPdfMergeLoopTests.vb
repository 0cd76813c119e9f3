Imports iTextSharp.text
Imports iTextSharp.text.pdf

' The zip and PDF-merge loops as the program starts them: an _in folder under system_basepath_web becomes its _out.
Partial Public Class DispatcherTests

    ''' <summary>Runs the loop with system_basepath_web at a new folder holding shared/sub/batch_in with the given
    ''' files until batch_out/name appears, and returns its path.</summary>
    Private Shared Function RunFolderLoop(loopStart As Threading.ThreadStart, subFolder As String, name As String, files As Dictionary(Of String, Byte())) As String
        ' NewFolder's return is the root that holds shared/sub/batch_in, and the trailing slash is
        ' added because every later path is joined by plain string concatenation.
        MelroroCommon.system_basepath_web = NewFolder("shared/" & subFolder & "/batch_in") & "/"
        For Each f In files
            File.WriteAllBytes(MelroroCommon.system_basepath_web & "shared/" & subFolder & "/batch_in/" & f.Key, f.Value)
        Next
        ' The expected output path is fixed before the loop starts, so the wait below only has to
        ' look for that one file.
        Dim result = MelroroCommon.system_basepath_web & "shared/" & subFolder & "/batch_out/" & name
        ' A background thread does not keep the test process alive if the loop never returns on
        ' its own.
        Dim loopThread As New Threading.Thread(loopStart) With {.IsBackground = True}
        loopThread.Start()
        ' Polling every 200 ms for up to 30 seconds gives at most about 150 checks. On timeout the
        ' path is still returned, and the caller's attempt to open it then fails.
        Dim deadline = Now.AddSeconds(30)
        While Not File.Exists(result) AndAlso Now < deadline
            Threading.Thread.Sleep(200)
        End While
        loopThread.Abort()
        Return result
    End Function

    <Fact>
    Public Sub ZipLoopZipsAnInFolderIntoItsOutFolder()
        ' The one input file holds the bytes 65 and 66, and the entry extracted from the zip must
        ' hold the same two bytes.
        Dim zipFile = RunFolderLoop(AddressOf MelroroZipHandler.zipmainloop, "zip", "files.zip", New Dictionary(Of String, Byte()) From {{"a.txt", {65, 66}}})
        Using zip = Ionic.Zip.ZipFile.Read(zipFile), content As New MemoryStream()
            zip("a.txt").Extract(content)
            Assert.Equal({65, 66}, content.ToArray())
        End Using
    End Sub

    Private Shared Function Pdf(pages As Integer) As Byte()
        Using stream As New MemoryStream()
            ' The document writes into the memory stream. Closing the document completes the PDF,
            ' and ToArray still works on a MemoryStream after it is closed.
            Dim document As New Document(PageSize.A4)
            PdfWriter.GetInstance(document, stream)
            document.Open()
            For n = 1 To pages
                ' iTextSharp ignores NewPage on a page that is still empty, so a loop from 1 to
                ' pages yields exactly that many pages.
                document.NewPage()
                document.Add(New Paragraph("Page " & n))
            Next
            document.Close()
            Return stream.ToArray()
        End Using
    End Function

    <Fact>
    Public Sub PdfMergeLoopMergesAnInFolderIntoItsOutFolder()
        ' The two inputs have 1 and 2 pages, so a merge of both gives the 3 pages checked below.
        Dim merged = RunFolderLoop(AddressOf MelroroPdfMerge.pdfmergemainloop, "pdfmerge", "merged.pdf", New Dictionary(Of String, Byte()) From {{"a.pdf", Pdf(1)}, {"b.pdf", Pdf(2)}})
        Using reader As New PdfReader(merged)
            Assert.Equal(3, reader.NumberOfPages)
        End Using
    End Sub

End Class
