' Runs an endless housekeeping loop that, every two seconds, removes stale working folders under
' shared\pdfmerge and shared\zip in the web base path and deletes mail data files under the log
' folder older than 30 days. cleanermainloop calls the three cleaners in a fixed order, and each
' cleaner catches and logs its own errors so that one failure does not end the loop. The folder
' cleaners only consider directories ending in "_in" that have been untouched for 15 minutes, and
' skip them while a matching "_out_temp" folder exists.
Imports System.IO
Module MelroroCleaner

    ''' <summary>
    ''' Never returns, so whoever calls this is blocked for good.
    ''' </summary>
    Sub cleanermainloop()
        log("Enter cleanermainloop")
        While True
            cleanMergeFolder()
            cleanZipFolder()
            cleanMailData()
            'wait 2000 ms between runs
            Threading.Thread.Sleep(2000)
        End While
    End Sub


    ''' <summary>
    ''' Walks the tree with an explicit stack instead of recursion. A directory that cannot be read
    ''' is skipped along with its subfolders, so a missing root gives an empty list.
    ''' </summary>
    Function GetFilesRecursive(initial As String) As List(Of String)
        Dim result As New List(Of String)()
        Dim stack As New Stack(Of String)
        stack.Push(initial)

        Do While (stack.Count > 0)
            Dim dir As String = stack.Pop
            Try
                ' Subfolders are pushed only after GetFiles succeeds, so a failure here also hides
                ' everything below this directory.
                result.AddRange(Directory.GetFiles(dir, "*.*"))
                Dim directory_name As String
                For Each directory_name In Directory.GetDirectories(dir)
                    stack.Push(directory_name)
                Next
            Catch ex As Exception
            End Try
        Loop
        Return result
    End Function

    Sub cleanMailData()
        Dim log_base_path As String = LOG_FOLDER
        Dim maildatapathrel As String = "maildata\"

        Try
            Dim list As List(Of String)
            ' The parts are joined as plain strings, so LOG_FOLDER must end with a path separator.
            list = GetFilesRecursive(log_base_path & maildatapathrel)

            For Each fil As String In list
                ' A listed file may already be gone by now, so it is checked again before its time
                ' is read.
                If IO.File.Exists(fil) Then
                    Dim f As New IO.FileInfo(fil)
                    ' A file last written 31 days ago gives TotalDays 31 > 30 and is deleted. One
                    ' aged exactly 30.0 days is kept.
                    If (Now.Subtract(f.LastWriteTime).TotalDays > 30) Then
                        File.Delete(fil)
                    End If

                End If
            Next
        Catch ex As Exception
            log("ERROR cleanMailData " & ex.Message)
        End Try

    End Sub

    Sub cleanMergeFolder()
        Dim zip_base_path As String = system_basepath_web
        Dim zippathrel As String = "shared\pdfmerge\"

        Try
            ' Only direct children are listed. If the folder is missing, the whole pass is logged
            ' as a single error.
            Dim dirs As String() = IO.Directory.GetDirectories(zip_base_path & zippathrel)
            ' The regex is anchored at the end, so "job_in" matches but "job_in_done" does not.
            Dim result = From dir In dirs
                Where System.Text.RegularExpressions.Regex.IsMatch(dir, "_in$")
                Select dir
            For Each Dir As String In result.ToArray()
                Dim dirinfo = New IO.DirectoryInfo(Dir)
                If (dirinfo.LastWriteTime < DateTime.Now.AddMinutes(-15)) Then
                    ' For "...\pdfmerge\job42_in", cutting three characters gives "...\job42",
                    ' which yields "...\job42_out" and the guard path "...\job42_out_temp".
                    Dim basename As String = Left(Dir, Len(Dir) - Len("_in"))
                    Dim outdone As String = basename & "_in_done"
                    Dim outin As String = basename & "_in"
                    Dim outout As String = basename & "_out"
                    'the folder is not deleted if an update is running
                    If (System.IO.Directory.Exists(basename & "_out_temp")) Then
                        'do nothing
                    Else
                        'delete
                        Try
                            ' Both deletes share one Try, so _in is removed only if removing _out
                            ' succeeded; a missing _out is skipped and _in is still removed.
                            If IO.Directory.Exists(outout) Then IO.Directory.Delete(outout, True)
                            IO.Directory.Delete(outin, True)
                        Catch ex As Exception
                            ' A failure here is logged and the loop moves on to the next folder.
                            log("ERROR cleanMergeFolder " & ex.Message)


                        End Try
                    End If
                End If
            Next
        Catch ex As Exception
            log("ERROR cleanMergeFolder " & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Same rules as cleanMergeFolder, applied to shared\zip with its own log prefix.
    ''' </summary>
    Sub cleanZipFolder()
        Dim zip_base_path As String = system_basepath_web
        Dim zippathrel As String = "shared\zip\"

        Try
            Dim dirs As String() = IO.Directory.GetDirectories(zip_base_path & zippathrel)
            Dim result = From dir In dirs
                Where System.Text.RegularExpressions.Regex.IsMatch(dir, "_in$")
                Select dir
            For Each Dir As String In result.ToArray()
                Dim dirinfo = New IO.DirectoryInfo(Dir)
                If (dirinfo.LastWriteTime < DateTime.Now.AddMinutes(-15)) Then
                    Dim basename As String = Left(Dir, Len(Dir) - Len("_in"))
                    Dim outdone As String = basename & "_in_done"
                    Dim outin As String = basename & "_in"
                    Dim outout As String = basename & "_out"
                    'the folder is not deleted if an update is running
                    If (System.IO.Directory.Exists(basename & "_out_temp")) Then
                        'do nothing
                    Else
                        'delete
                        Try
                            If IO.Directory.Exists(outout) Then IO.Directory.Delete(outout, True)
                            IO.Directory.Delete(outin, True)
                        Catch ex As Exception
                            log("ERROR cleanZipFolder " & ex.Message)


                        End Try
                    End If
                End If
            Next
        Catch ex As Exception
            log("ERROR cleanZipFolder " & ex.Message)
        End Try

    End Sub


End Module
