' Runs without end, zipping input folders under the web base path's shared\zip folder. Every two
' seconds it lists the folders ending in "_in" and takes the first one that has neither an "_out"
' nor an "_out_temp" sibling. It zips that folder into "_out_temp\files.zip", then renames the
' temp folder to "_out". Because the rename comes last, an "_out" folder appears only once its zip
' is fully written. An existing "_out" or "_out_temp" marks an input as done or in progress.
Imports System.IO
Imports Ionic.Zip
Imports System.Text.RegularExpressions
Imports System.Threading

Module MelroroZipHandler

    Dim first = True

    Sub zipmainloop()
        '9 plocka alla directories med *_in
        Dim basepath As String = MelroroCommon.system_basepath_web
        Dim zippath As String = "shared\zip\"


        ' Created at start if absent, so the folder listing does not fail on a missing path.
        If Not Directory.Exists(basepath & zippath) Then
            Directory.CreateDirectory(basepath & zippath)
        End If
        While True
            Dim zipretfiles() As String


            If First = True Then
                zipretfiles = (From dir As String In IO.Directory.GetDirectories(basepath & zippath)
                              Where Regex.IsMatch(dir, "_in$")).ToArray()
                First = False
            End If

            Dim jobfound = False
            Dim predirnext = False
            Dim in_dir = ""
            Dim out_dir = ""
            Dim out_dir_temp = ""
            Dim out_dir_first = ""
            Dim x = 0


            Try

                zipretfiles = (From dir As String In IO.Directory.GetDirectories(basepath & zippath)
            Where Regex.IsMatch(dir, "_in$")).ToArray()


                ' Stops at the first free input or after the last folder, so at most one input is
                ' zipped per pass.
                While jobfound <> True And zipretfiles.Count > 0
                    in_dir = zipretfiles(x)

                    ' For "...\job1_in" this gives "...\job1_out" and "...\job1_out_temp".
                    out_dir = Left(in_dir, Len(in_dir) - Len("_in")) & "_out"
                    out_dir_temp = Left(in_dir, Len(in_dir) - Len("_in")) & "_out_temp"

                    If Not (Directory.Exists(out_dir) Or Directory.Exists(out_dir_temp)) Then
                        out_dir_first = out_dir_temp
                        jobfound = True
                        predirnext = True
                    End If

                    x += 1
                    If x = zipretfiles.Count Then
                        jobfound = True
                    End If

                End While


                If predirnext Then
                    log("Job found")
                    Directory.CreateDirectory(out_dir_first)

                    Using zip As ZipFile = New ZipFile
                        zip.AddDirectory(in_dir)
                        zip.Save(out_dir_first + "\files.zip")
                    End Using

                    Directory.Move(out_dir_first, out_dir)

                End If

            Catch ex As Exception
                ' The loop continues. A leftover "_out_temp" folder is removed so this input is
                ' picked again on a later pass.
                log("Error zip handler: " & ex.Message)
                If out_dir_first <> "" AndAlso Directory.Exists(out_dir_first) Then
                    Try
                        Directory.Delete(out_dir_first, True)
                    Catch
                    End Try
                End If
                log("in folder: " & in_dir)
                log("out folder: " & out_dir)
            End Try

            ' The two-second pause also follows errors, so a failing input is retried at that
            ' rate.
            System.Threading.Thread.Sleep(2000)
        End While


    End Sub

End Module
