' Polls the shared pdfmerge folder every two seconds for batch folders ending in "_in" and merges
' one batch per pass. A batch qualifies only if neither its "_out" nor its "_out_temp" sibling
' exists. MergeFiles writes merged.pdf into "_out_temp", which is then renamed to "_out", so
' "_out" appears only when the merge is complete and marks the batch as done.
Imports System.IO
Imports System.Text.RegularExpressions

Imports iTextSharp
Imports iTextSharp.text
Imports iTextSharp.text.pdf

Imports JalraTor

Module MelroroPdfMerge
    Public Sub pdfmergemainloop()

        Dim basepath = system_basepath_web

        Dim basedir = "shared\pdfmerge\"

        If Not Directory.Exists(basepath & basedir) Then Directory.CreateDirectory(basepath & basedir)

        While True

            Dim mergeInProgress = False
            Dim mergeComplete = False
            Dim dirIn = ""
            Dim dirOut = ""
            Dim dirOutTemp = ""
            Dim dirOutMerge = ""

            Dim counter As Integer = 0

            Try

                ' The pattern is anchored at the end of the full path, so only folders whose names
                ' end in "_in" count as batches.
                Dim mergeDirs = Directory.GetDirectories(basepath & basedir).Select(Function(dir) dir).Where(Function(dir) Regex.IsMatch(dir, "_in$")).ToArray

                ' Scans candidates in order and stops at the first unclaimed batch or after the
                ' last one. For example, with three batches whose first two already have "_out",
                ' the third is chosen.
                While mergeInProgress = False And mergeDirs.Count > 0

                    dirIn = mergeDirs(counter)
                    dirOut = Left(dirIn, Len(dirIn) - Len("_in")) & "_out"
                    dirOutTemp = Left(dirIn, Len(dirIn) - Len("_in")) & "_out_temp"

                    If Not (Directory.Exists(dirOut) Or Directory.Exists(dirOutTemp)) Then
                        dirOutMerge = dirOutTemp
                        mergeInProgress = True
                        mergeComplete = True
                    End If

                    counter = counter + 1

                    ' This only ends the scan; mergeComplete stays False when no batch qualified,
                    ' so nothing is merged.
                    If counter = mergeDirs.Count Then
                        mergeInProgress = True
                    End If


                End While

                If mergeComplete Then

                    Directory.CreateDirectory(dirOutMerge)
                    Dim docsToMerge = Directory.GetFiles(dirIn, "*.pdf")
                    MergeFiles(dirOutMerge & "\merged.pdf", docsToMerge)
                    ' The rename publishes the finished result in one step.
                    Directory.Move(dirOutMerge, dirOut)

                End If

            Catch ex As Exception
                log("Error pdfmerge: " & ex.Message)
                ' A failed merge leaves no "_out_temp" behind, so the batch is tried again on a later pass.
                Try
                    If dirOutMerge <> "" AndAlso Directory.Exists(dirOutMerge) Then Directory.Delete(dirOutMerge, True)
                Catch
                End Try
                log("in folder: " & dirIn)
                log("out folder: " & dirOut)
            End Try

            Threading.Thread.Sleep(2000)

        End While

    End Sub

    Sub MergeFiles(ByVal destinationFile As String, ByVal sourceFiles As String())

        Dim reader As PdfReader = Nothing
        Dim output As FileStream = Nothing

        Try
            Dim f As Integer = 0

            ' An empty batch throws here; MergeFiles logs the error and rethrows it.
            reader = New PdfReader(sourceFiles(f))
            Dim n As Integer = reader.NumberOfPages

            ' The first page of the first file sets the starting page size, and each imported page
            ' resets it before NewPage.
            Dim document As Document = New Document(reader.GetPageSizeWithRotation(1))
            output = New FileStream(destinationFile, FileMode.Create)
            Dim writer As PdfWriter = PdfWriter.GetInstance(document, output)

            document.Open()

            Dim cb As PdfContentByte = writer.DirectContent
            Dim page As PdfImportedPage

            Dim rotation As Integer

            While f < sourceFiles.Length
                Dim i As Integer = 0
                While i < n
                    ' Incremented before use because PdfReader pages are numbered from 1, so i
                    ' runs 1 through n.
                    i = i + 1
                    document.SetPageSize(reader.GetPageSizeWithRotation(i))
                    document.NewPage()

                    page = writer.GetImportedPage(reader, i)

                    rotation = reader.GetPageRotation(i)

                    ' Quarter-turned pages get a transform that rotates the content and shifts it
                    ' up by the rotated page height so it lands on the page.
                    If rotation = 90 Or rotation = 270 Then
                        cb.AddTemplate(page, 0, -1.0F, 1.0F, 0, 0, reader.GetPageSizeWithRotation(i).Height)
                    Else
                        cb.AddTemplate(page, 1.0F, 0, 0, 1.0F, 0, 0)
                    End If
                End While

                f = f + 1

                If f < sourceFiles.Length Then
                    ' FreeReader flushes what the writer still needs from this reader before it is
                    ' closed and replaced by the next file's reader.
                    writer.FreeReader(reader)
                    reader.Close()
                    reader = New PdfReader(sourceFiles(f))
                    n = reader.NumberOfPages
                End If

            End While

            document.Close()
            reader.Dispose()
            reader.Close()
            writer.Close()

        Catch ex As Exception
            log(ex.Message)
            If reader IsNot Nothing Then reader.Close()
            If output IsNot Nothing Then output.Close()
            ' Rethrown so the main loop logs the batch folders and removes the partial
            ' "_out_temp".
            Throw
        End Try


    End Sub

End Module
