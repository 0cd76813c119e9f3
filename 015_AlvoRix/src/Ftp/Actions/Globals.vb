' Transfers files between a local folder and an FTP server, choosing files by a wildcard name
' pattern. Exporter uploads each matching local file to ToUrl and then deletes or moves the local
' copy. Importer lists the remote directory at FromUrl, downloads each matching file into ToFolder
' and then deletes or moves the remote copy. Helper turns the pattern into the regular expression
' that both classes match against bare file names. Each class reads its settings from a
' configuration object and reports progress through the log delegate passed to its constructor.
Imports System.IO
Imports System.Net
Imports System.Text.RegularExpressions
Imports AlvoRix.Ftp.Models


Namespace Ftp.Actions
Public Class Helper
    ''' <summary>
    ''' Example: "*.csv" escapes to "\*\.csv" and becomes "^.*\.csv$". That matches "a.csv" but not
    ''' "a.csv.bak", and "?" matches exactly one character. No RegexOptions are passed, so matching
    ''' is case-sensitive.
    ''' </summary>
    Public Shared Function WildCardToRegular(value As String) As String
        Return "^" & Regex.Escape(value).Replace("\?", ".").Replace("\*", ".*") & "$"
    End Function

End Class
Public Class Exporter
    Private log As Action(Of String)


    Private Property config As ExportConfiguration

    Public Sub New(conf As ExportConfiguration, logAction As Action(Of String))
        Me.config = conf
        Me.log = logAction
    End Sub

    Public Sub [Export]()
        Dim downloadedFiles As New List(Of String)
        ' GetFiles lists only the top level of FromFolder, and the pattern is tested against the
        ' file name without its directory.
        For Each file In Directory.GetFiles(config.FromFolder) _
                .Where(Function(f) Regex.IsMatch(Path.GetFileName(f), Helper.WildCardToRegular(config.Predicate)))

            log(String.Format("Ftp export - uploading file: {0}", file))
            ' Upload errors are not caught, so a failed upload stops the export; that file and the
            ' remaining ones are neither uploaded nor post-processed.
            My.Computer.Network.UploadFile(file, String.Format("{0}/{1}", config.ToUrl, Path.GetFileName(file)), config.Username, config.Password)

            'Post process files
            PostProcess(file, config.LocalPostProcessAction)

        Next
    End Sub

    ''' <summary>
    ''' Handles local files despite the parameter name. Any value other than Delete or Move leaves
    ''' the file in place.
    ''' </summary>
    Private Sub PostProcess(fileName As String, remotePostProcessAction As RemoteFilePostProcessAction)
        Select Case remotePostProcessAction

            Case RemoteFilePostProcessAction.Delete
                log(String.Format("Ftp export - Deleting local file: {0}", fileName))
                File.Delete(fileName)

            Case RemoteFilePostProcessAction.Move
                Dim destinationPath = String.Format("{0}", IO.Path.Combine(config.LocalFilePostProcessPath, Path.GetFileName(fileName)))
                log(String.Format("Ftp export - Moving local file: {0} to: {1}", fileName, destinationPath))
                ' The target folder is created on demand.
                If Directory.Exists(config.LocalFilePostProcessPath) = False Then
                    Directory.CreateDirectory(config.LocalFilePostProcessPath)
                End If

                ' File.Move throws when the destination exists, so an earlier copy with the same
                ' name is deleted first and effectively overwritten.
                If File.Exists(destinationPath) Then
                    File.Delete(destinationPath)
                End If

                File.Move(fileName, destinationPath)
        End Select
    End Sub
End Class
Public Class Importer
    Private log As Action(Of String)


    Private Property config As ImportConfiguration

    Public Sub New(conf As ImportConfiguration, logAction As Action(Of String))
        config = conf
        log = logAction
    End Sub

    ''' <summary>
    ''' Streams the remote file in binary mode to targetFolder plus its file name, and
    ''' FileMode.Create overwrites any local file of that name. Errors are logged with the inner
    ''' message and stack trace, then rethrown, so Import stops at the first failed download.
    ''' </summary>
    Private Sub DownloadFile(fileName As String, targetFolder As String, username As String, password As String)

        'Download file
        Try
            Dim getRequest As FtpWebRequest = CType(WebRequest.Create(fileName), FtpWebRequest)
            getRequest.UseBinary = True
            getRequest.Method = WebRequestMethods.Ftp.DownloadFile
            getRequest.Credentials = New NetworkCredential(username, password)

            Using getResponse As FtpWebResponse = CType(getRequest.GetResponse(), FtpWebResponse)
            Dim ftpStream As Stream = getResponse.GetResponseStream()
            Dim reader As StreamReader = New StreamReader(ftpStream)

            ' GetFullPath resolves a relative target folder against the process's current
            ' directory.
            Dim destinationPath = IO.Path.Combine(Path.GetFullPath(targetFolder), Path.GetFileName(fileName))
            Using targetstream As FileStream = New FileStream(destinationPath, FileMode.Create)
            'Save file to disk
            Dim writeBuffer(2048) As Byte
            ' Copies in chunks of up to 2048 bytes until Read returns 0 at end of stream.
            Dim readByteCount = ftpStream.Read(writeBuffer, 0, 2048)
            Do While readByteCount > 0
                targetstream.Write(writeBuffer, 0, readByteCount)
                readByteCount = ftpStream.Read(writeBuffer, 0, 2048)
            Loop

            targetstream.Close()
            ftpStream.Close()
            End Using
            End Using
        Catch ex As Exception

            Dim message = String.Format("Error in Ftp import: {0} - {1} - {2}", ex.Message, ex.InnerException?.Message, ex.StackTrace)
            log(message)
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' ListDirectory returns one name per line. Each matching name is downloaded and post-processed
    ''' before the next line is read, so the listing response stays open during the transfers. An
    ''' exception from DownloadFile or a Delete post-process ends the import and leaves later files
    ''' untouched.
    ''' </summary>
    Public Sub [Import]()

        'Get remote file list
        Dim listDirectoryRequest As FtpWebRequest = CType(WebRequest.Create(config.FromUrl), FtpWebRequest)
        listDirectoryRequest.Method = WebRequestMethods.Ftp.ListDirectory
        listDirectoryRequest.Credentials = New NetworkCredential(config.Username, config.Password)
        Using listDirectoryResponse As FtpWebResponse = CType(listDirectoryRequest.GetResponse(), FtpWebResponse)
        Dim listDirectoryStream As Stream = listDirectoryResponse.GetResponseStream()
        Using reader As New StreamReader(listDirectoryStream)

        'Download files
        Dim fileName As String = reader.ReadLine()
        Do While fileName IsNot Nothing
            If Regex.IsMatch(Path.GetFileName(fileName), Helper.WildCardToRegular(config.Predicate)) Then
                ' GetFileName drops any path prefix in the listing line, and the URL is rebuilt
                ' from FromUrl.
                Dim remoteFileName = String.Format("{0}/{1}", config.FromUrl, Path.GetFileName(fileName))
                log(String.Format("Ftp import - downloading file: {0}", remoteFileName))
                DownloadFile(remoteFileName, String.Format("{0}", config.ToFolder), config.Username, config.Password)

                'Post process files
                PostProcess(remoteFileName, config.RemotePostProcessAction)
            End If
            fileName = reader.ReadLine()

        Loop

        reader.Close()
        listDirectoryResponse.Close()
        End Using
        End Using
    End Sub


    ''' <summary>
    ''' Delete is a single request whose failure propagates to Import. Move runs three separately
    ''' caught steps in order: check whether the target exists, delete an existing target, and
    ''' rename the file into the post-process folder. Each step's description is collected and
    ''' logged as one line at the end.
    ''' </summary>
    Private Sub PostProcess(fileName As String, remotePostProcessAction As RemoteFilePostProcessAction)

        Select Case remotePostProcessAction
            Case RemoteFilePostProcessAction.Delete
                log(String.Format("Ftp import - Deleting remote file: {0}", fileName))
                Dim request = CType(WebRequest.Create(fileName), FtpWebRequest)
                request.Method = WebRequestMethods.Ftp.DeleteFile

                request.Credentials = New NetworkCredential(config.Username, config.Password)
                Dim response As FtpWebResponse = CType(request.GetResponse(), FtpWebResponse)

                Dim responseStatus As String = response.StatusDescription

                response.Close()

            Case RemoteFilePostProcessAction.Move
                ' Example: folder "done" and file "a.csv" give "/done/a.csv". This value serves
                ' both as the path appended to Host and as the rename target.
                Dim destinationPath = String.Format("/{0}/{1}", config.RemoteFilePostProcessPath, Path.GetFileName(fileName))
                log(String.Format("Ftp import - Moving remote file: {0} to: {1}", fileName, destinationPath))

                Dim fileExists = True
                Dim todoList = New List(Of String)

                Dim queryForTheFile = String.Format("Query for the file {0} in folder {1}", fileName, config.RemoteFilePostProcessPath)

                Try
                    Dim request = CType(WebRequest.Create(String.Format("{0}/{1}", config.Host.TrimEnd("/"), destinationPath)), FtpWebRequest)
                    request.UseBinary = True
                    request.Method = WebRequestMethods.Ftp.GetDateTimestamp

                    request.Credentials = New NetworkCredential(config.Username, config.Password)
                    Dim response As FtpWebResponse = CType(request.GetResponse(), FtpWebResponse)
                    ' Reaching this line means the timestamp query succeeded, which is taken as
                    ' proof the file exists.
                    queryForTheFile = queryForTheFile & ": File is allready pressent in post process folder"
                    log(queryForTheFile)
                    response.Close()
                Catch e As Exception
                    log(String.Format("{0}", e.Message))
                    queryForTheFile = queryForTheFile & ": File is not pressent in post process folder"
                    log(queryForTheFile)
                    ' Any exception, including connection or permission errors, is treated as the
                    ' file being absent.
                    fileExists = False
                End Try
                todoList.Add(queryForTheFile)

                Dim removeFile = ""
                ' Removes the existing copy so the rename does not collide with it. A failed
                ' delete is only logged, and the rename is still attempted.
                If fileExists Then
                    removeFile = String.Format("Remove the duplicate file {0} and replace it with the same processed file {1}", destinationPath, fileName)
                    'delete existing file from post process folder
                    Try
                        Dim request = CType(WebRequest.Create(String.Format("{0}/{1}", config.Host.TrimEnd("/"), destinationPath)), FtpWebRequest)
                        request.Method = WebRequestMethods.Ftp.DeleteFile

                        request.Credentials = New NetworkCredential(config.Username, config.Password)
                        Dim response As FtpWebResponse = CType(request.GetResponse(), FtpWebResponse)

                        Dim responseStatus As String = response.StatusDescription

                        response.Close()
                    Catch e As Exception
                        log(String.Format("{0}", e.Message))
                    End Try
                    todoList.Add(removeFile)
                End If
                Dim moveFileToPostProcess = String.Format("Move the file {0} to post process folder {1}", fileName, config.RemoteFilePostProcessPath)
                'Move file to post process folder
                Try
                    Dim request = CType(WebRequest.Create(fileName), FtpWebRequest)

                    request.Method = WebRequestMethods.Ftp.Rename
                    request.Credentials = New NetworkCredential(config.Username, config.Password)
                    request.RenameTo = destinationPath

                    Dim response As FtpWebResponse = CType(request.GetResponse(), FtpWebResponse)

                    Dim responseStatus As String = response.StatusDescription

                    response.Close()
                Catch e As Exception
                    log(String.Format("{0}", e.Message))
                End Try
                todoList.Add(moveFileToPostProcess)

                log(Join(todoList.ToArray, "; "))
        End Select
    End Sub
End Class
End Namespace
