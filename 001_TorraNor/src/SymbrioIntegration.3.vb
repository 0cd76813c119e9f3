' Moves XML files between a local temp folder and an FTP server, and defines the classes that are
' serialized into those files. On export, ToXmlFile writes an object to TEMP_FOLDER as a .xml
' file, GetFilesToExport finds such files by a name fragment, ExportSymbrioFile uploads each one
' and renames it to .done, and RemoveOldExportFiles later deletes .done files older than an hour.
' On import, an FTP directory is listed, each name that resolves inside the temp folder is
' downloaded there, and the local paths are returned; RemoveSymbrioFiles deletes a remote file.
' The code shares the module-level values TEMP_FOLDER, dsn and rs1, and GetMainProjectTimeSync
' reads from whichever row rs1 is on when it is called.
Imports MelroroCommon
Imports JalraTor
Imports JalraTor.Models
Imports System.Xml.Serialization
Imports System.IO
Imports System.Net

Partial Public Module SymbrioIntegration

    ''' <summary>
    ''' Only renamed files are removed, so unsent .xml files are kept. Age is measured from creation
    ''' time: at 10:30 a file created at 09:00 is deleted, and one created at 09:45 is kept for a
    ''' later run.
    ''' </summary>
    Private Sub RemoveOldExportFiles()
        For Each filePath As String In Directory.GetFiles(TEMP_FOLDER, "*.done")
            Dim fileInfo As New FileInfo(filePath)
            If fileInfo.CreationTime < Date.Now.AddHours(-1) Then File.Delete(filePath)
        Next
    End Sub

#Region "Helper functions"

    ''' <summary>
    ''' Returns the default Date (year 1) when no row matches or time_sync is null. When several
    ''' rows match, the last row read wins.
    ''' </summary>
    Private Function GetMainProjectTimeSync() As Date
        Dim timeSync As Date

        'Get last export date for main project
        Using conn As New SqlClient.SqlConnection(dsn)
            conn.Open()
            ' The company comes from the current row of rs1, so rs1 must already be positioned on
            ' a valid row. The resource type is the fixed value 164.
            Dim getLastCmd As New SqlClient.SqlCommand("select time_sync from external_sync_config where int_company = " & toSQLint(rs1.Item("int_company")) & " and int_resourcetype = " & 164, conn)
            Dim rs As SqlClient.SqlDataReader = getLastCmd.ExecuteReader
            While rs.Read
                If Not IsDBNull(rs.Item("time_sync")) Then timeSync = rs.Item("time_sync")
            End While
        End Using
        Return timeSync
    End Function

    ''' <summary>
    ''' Matches any .xml file whose name contains uniqueString anywhere. Renamed .done files no
    ''' longer match, so they are not sent twice.
    ''' </summary>
    Private Function GetFilesToExport(uniqueString As String) As String()
        Return Directory.GetFiles(TEMP_FOLDER, "*" & uniqueString & "*.xml")
    End Function

    ''' <summary>
    ''' The remote path is uri, targetFolder and the local file name joined with "/". For example,
    ''' targetFolder "In" and C:\tmp\a.xml give uri &amp; "/In/a.xml". With an empty targetFolder
    ''' the result contains "//".
    ''' </summary>
    Public Sub ExportSymbrioFile(fileNameFullPath As String, uri As String, username As String, password As String, Optional targetFolder As String = "")
        log("Exporting file " & fileNameFullPath & " to " & uri & "/" & targetFolder & "/" & Path.GetFileName(fileNameFullPath))

        Dim fullUri As String = uri & "/" & targetFolder & "/" & Path.GetFileName(fileNameFullPath)
        ' WebRequest.Create chooses the request type from the URI scheme, so this only works for
        ' ftp URIs.
        Dim FTPreq As FtpWebRequest = HttpWebRequest.Create(fullUri)
        FTPreq.Method = WebRequestMethods.Ftp.UploadFile
        FTPreq.Credentials = New NetworkCredential(username, password)

        Dim fileContents As Byte()
        Using sourceStream As New StreamReader(fileNameFullPath)
            ' The file is decoded as text and encoded again as UTF-8 without a byte-order mark, so
            ' the uploaded bytes can differ from the bytes on disk.
            fileContents = Text.Encoding.UTF8.GetBytes(sourceStream.ReadToEnd())
        End Using
        ' The length is the byte count after encoding, not the character count.
        FTPreq.ContentLength = fileContents.Length

        Using requestStream As Stream = FTPreq.GetRequestStream()
            requestStream.Write(fileContents, 0, fileContents.Length)
        End Using

        ' If the upload or the response fails, an exception is thrown before the rename, so the
        ' file stays .xml and is picked up again on the next export.
        Dim response As FtpWebResponse = FTPreq.GetResponse()
        response.Close()
        System.Threading.Thread.Sleep(100)
        ' Renaming to .done marks the file as sent and hands it over to RemoveOldExportFiles.
        File.Move(fileNameFullPath, fileNameFullPath & ".done")
    End Sub

    ''' <summary>
    ''' Local variant: returns the full paths of every file in folder\type. It throws if that
    ''' directory does not exist.
    ''' </summary>
    Public Function ImportSymbrioFiles(type As String, folder As String) As List(Of String)
        Return Directory.GetFiles(Path.Combine(folder, type)).ToList()
    End Function

    ''' <summary>
    ''' Lists uri/Outgoing/type/ and downloads each listed name into TEMP_FOLDER. The returned list
    ''' holds local paths in listing order.
    ''' </summary>
    Public Function ImportSymbrioFiles(type As String, uri As String, username As String, password As String, syncConfig As external_sync_config) As List(Of String)
        Dim list As New List(Of String)

        Dim FtpReq As FtpWebRequest = HttpWebRequest.Create(uri & "/Outgoing/" & type & "/")
        FtpReq.Method = WebRequestMethods.Ftp.ListDirectory
        FtpReq.Credentials = New NetworkCredential(username, password)
        ' 120 × 60000 ms allows two hours for each read or write.
        FtpReq.ReadWriteTimeout = 120 * 60000
        FtpReq.UsePassive = True
        ' KeepAlive is off, so the control connection closes once this listing finishes.
        FtpReq.KeepAlive = False
        Dim response As FtpWebResponse = Nothing
        Dim responseStream As Stream = Nothing
        Dim reader As StreamReader = Nothing
        Try
            response = FtpReq.GetResponse()
            responseStream = response.GetResponseStream()
            reader = New StreamReader(responseStream)
            Dim file As String = reader.ReadLine

            While Not file Is Nothing
                ' TEMP_FOLDER is joined by plain concatenation, so a name such as "..\x" resolves
                ' outside the folder; such names are logged and skipped.
                If IsInsideTempFolder(MelroroCommon.TEMP_FOLDER & file) Then
                    If IO.File.Exists(MelroroCommon.TEMP_FOLDER & file) Then IO.File.Delete(MelroroCommon.TEMP_FOLDER & file)
                    ' A failed download throws out of the loop. A WebException then goes to the
                    ' handler below, and files already downloaded stay on disk.
                    DownloadFile(uri & "/Outgoing/" & type & "/" & file, MelroroCommon.TEMP_FOLDER & file, username, password)
                    list.Add(MelroroCommon.TEMP_FOLDER & file)
                Else
                    MelroroCommon.log("Skipping file " & file & " in " & uri & "/Outgoing/" & type)
                End If
                file = reader.ReadLine()
            End While

        Catch ex As WebException
            ' Error text includes status, messages and stack trace.
            Dim info As String = String.Format("Error getting response: {0} {1} {2} {3} {4}", ex.Response, ex.Status, ex.Message, ex.InnerException?.Message, ex.StackTrace)
            MelroroCommon.log(info)
            Using context = New MelroroContext(dsn)
                ' The error is stored on the passed sync config through a new context, so the
                ' caller's failure is also persisted. The exception is then rethrown, and the
                ' partial list is lost.
                syncConfig = context.external_sync_config.Attach(syncConfig)
                syncConfig.str_syncerror = info
                context.SaveChanges()
            End Using
            Throw
        Catch ex As Exception
            MelroroCommon.log(String.Format("Error on ImportSymbrioFiles with type = {0}, uri = {1}: {2} {3} {4}", type, uri, ex.Message, ex.InnerException?.Message, ex.StackTrace))
        Finally
            ' Runs on every path, including the rethrow, so the listing connection is always
            ' released.
            If Not reader Is Nothing Then reader.Close()
            If Not response Is Nothing Then response.Close()
        End Try

        Return list
    End Function

    ''' <summary>
    ''' Same flow as the FTP overload of ImportSymbrioFiles, except uri and folder are joined with
    ''' no separator, so folder must supply its own leading "/".
    ''' </summary>
    Public Function ImportSymbrioFilesFromFolder(uri As String, folder As String, username As String, password As String, syncConfig As external_sync_config) As List(Of String)
        Dim list As New List(Of String)

        ' KeepAlive is not set here, so the default stays in effect.
        Dim FtpReq As FtpWebRequest = HttpWebRequest.Create(uri & folder & "/")
        FtpReq.Method = WebRequestMethods.Ftp.ListDirectory
        FtpReq.Credentials = New NetworkCredential(username, password)
        FtpReq.ReadWriteTimeout = 120 * 60000
        FtpReq.UsePassive = True
        Try
            Using response As FtpWebResponse = FtpReq.GetResponse()
                Dim responseStream As Stream = response.GetResponseStream()
                Using reader As New StreamReader(responseStream)
                    Dim file As String = reader.ReadLine

                    While Not file Is Nothing
                        If IsInsideTempFolder(MelroroCommon.TEMP_FOLDER & file) Then
                            If IO.File.Exists(MelroroCommon.TEMP_FOLDER & file) Then IO.File.Delete(MelroroCommon.TEMP_FOLDER & file)
                            DownloadFile(uri & folder & "/" & file, MelroroCommon.TEMP_FOLDER & file, username, password)
                            list.Add(MelroroCommon.TEMP_FOLDER & file)
                        Else
                            MelroroCommon.log("Skipping file " & file & " in " & uri & folder)
                        End If
                        file = reader.ReadLine()
                    End While

                    reader.Close()
                End Using
                response.Close()
            End Using
        Catch ex As WebException
            Dim info As String = String.Format("Error getting response: {0} {1} {2} {3} {4}", ex.Response, ex.Status, ex.Message, ex.InnerException?.Message, ex.StackTrace)
            MelroroCommon.log(info)
            Using context = New MelroroContext(dsn)
                syncConfig = context.external_sync_config.Attach(syncConfig)
                syncConfig.str_syncerror = info
                context.SaveChanges()
            End Using
            ' Rethrows after saving str_syncerror, as in the other import.
            Throw
        Catch ex As Exception
            MelroroCommon.log(String.Format("Error on ImportSymbrioFiles, uri = {0}{1}: {2} {3} {4}", uri, folder, ex.Message, ex.InnerException?.Message, ex.StackTrace))
        End Try

        Return list
    End Function

    Private Function IsInsideTempFolder(localPath As String) As Boolean
        Try
            ' The base is the directory part of TEMP_FOLDER & "_". With TEMP_FOLDER "C:\tmp\" this
            ' gives "C:\tmp"; without the trailing separator it gives the parent folder.
            Dim baseFolder As String = Path.GetDirectoryName(Path.GetFullPath(MelroroCommon.TEMP_FOLDER & "_"))
            ' The trailing separator stops a sibling such as "C:\tmp2" from matching "C:\tmp" as a
            ' prefix.
            If Not baseFolder.EndsWith(Path.DirectorySeparatorChar.ToString()) Then baseFolder &= Path.DirectorySeparatorChar
            ' Normalizes ".." first: "C:\tmp\..\a.xml" becomes "C:\a.xml" and fails the check. The
            ' comparison ignores case.
            Return Path.GetFullPath(localPath).StartsWith(baseFolder, StringComparison.OrdinalIgnoreCase)
        Catch ex As Exception
            ' Invalid path characters or similar failures count as outside the folder.
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Declared without a return type and returns nothing useful; callers ignore the result. Any
    ''' FTP or IO error goes back to the caller.
    ''' </summary>
    Private Function DownloadFile(uri As String, savePath As String, username As String, password As String)
        Dim FtpReq As FtpWebRequest = HttpWebRequest.Create(uri)
        FtpReq.Method = WebRequestMethods.Ftp.DownloadFile
        FtpReq.Credentials = New NetworkCredential(username, password)
        FtpReq.ReadWriteTimeout = 120 * 60000
        FtpReq.UsePassive = True
        FtpReq.KeepAlive = False
        Using response As FtpWebResponse = FtpReq.GetResponse()
            Using responseStream As Stream = response.GetResponseStream()
                ' File.Create truncates any existing file at savePath.
                Using fs As IO.FileStream = File.Create(savePath)
                    responseStream.CopyTo(fs)
                End Using
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Deletes uri/Outgoing/folder/file and returns the server's status text. A failure throws
    ''' instead of returning.
    ''' </summary>
    Public Function RemoveSymbrioFiles(folder As String, file As String, uri As String, username As String, password As String)
        Dim FtpReq As FtpWebRequest = HttpWebRequest.Create(uri & "/Outgoing/" & folder & "/" & file)
        FtpReq.Method = WebRequestMethods.Ftp.DeleteFile
        FtpReq.Credentials = New NetworkCredential(username, password)

        Dim response As FtpWebResponse = FtpReq.GetResponse()
        Dim status As String = response.StatusDescription
        response.Close()
        Return status
    End Function

    ''' <summary>
    ''' Overrides only the root element name and namespace for the given type, so one class can be
    ''' written under a root chosen at run time.
    ''' </summary>
    Public Function CreateSerializer(ns As String, type As Type, rootElementName As String) As XmlSerializer
        Dim xmlAttributes As New XmlAttributes
        Dim xrootAttribute As New XmlRootAttribute
        xrootAttribute.ElementName = rootElementName
        xrootAttribute.Namespace = ns
        xmlAttributes.XmlRoot = xrootAttribute
        Dim attributeOverrides As New XmlAttributeOverrides
        attributeOverrides.Add(type, xmlAttributes)
        Return New XmlSerializer(type, attributeOverrides)
    End Function

#End Region


#Region "Export classes"

    Public Class SymbrioImportEventArgs
        Inherits EventArgs
        Public Property Company As Integer
        Public Property ResourceType As Integer
    End Class

    Public Class SymbrioExportEventArgs
        Inherits EventArgs
        Public Property Company As Integer
        Public Property ResourceType As Integer
    End Class

    Public Class SymbrioMainProjectIn

        Public Property Routing() As SymbrioRouting
        Public Property MainProject() As SymbrioMainProject

        Public Function ToXmlFile(fileName As String) As String
            Dim xmlSerializerNameSpaces As New XmlSerializerNamespaces
            ' Binds the prefix ns0 to the schema namespace so that prefix appears in the written
            ' XML.
            xmlSerializerNameSpaces.Add("ns0", "http://www.symbrio.com/schemas/symbriomainprojectin20133")
            Dim Serializer As XmlSerializer = SymbrioIntegration.CreateSerializer("http://www.symbrio.com/schemas/symbriomainprojectin20133", GetType(SymbrioMainProjectIn), "SymbrioXMLMainProjectIn")
            ' Writes to TEMP_FOLDER\fileName.xml, replacing any file of that name. The returned
            ' path fits the GetFilesToExport pattern when fileName contains the export's unique
            ' string.
            Dim text As String = Path.Combine(MelroroCommon.TEMP_FOLDER, fileName & ".xml")
            Using writer As TextWriter = New StreamWriter(text)
                Serializer.Serialize(writer, Me, xmlSerializerNameSpaces)
            End Using
            Return text
        End Function

    End Class

    Public Class SymbrioProjectIn
        Public Property Routing() As SymbrioRouting
        Public Property Project() As SymbrioProject

        Public Function ToXmlFile(fileName As String) As String
            Dim xmlSerializerNameSpaces As New XmlSerializerNamespaces
            xmlSerializerNameSpaces.Add("ns0", "http://www.symbrio.com/schemas/symbrioprojectin20133")
            Dim Serializer As XmlSerializer = SymbrioIntegration.CreateSerializer("http://www.symbrio.com/schemas/symbrioprojectin20133", GetType(SymbrioProjectIn), "SymbrioXMLProjectIn")
            Dim text As String = Path.Combine(MelroroCommon.TEMP_FOLDER, fileName & ".xml")
            ' Same output scheme as SymbrioMainProjectIn.ToXmlFile, with this class's namespace
            ' and root name.
            Dim writer As TextWriter = New StreamWriter(text)
            Serializer.Serialize(writer, Me, xmlSerializerNameSpaces)
            writer.Close()
            Return text
        End Function

    End Class

    ''' <summary>
    ''' All four values are written as attributes of the Routing element, not as child elements.
    ''' </summary>
    Public Class SymbrioRouting
        <XmlAttribute>
        Public Property SourceValue() As String
        <XmlAttribute>
        Public Property SourceType() As String
        <XmlAttribute>
        Public Property DestinationValue() As String
        <XmlAttribute>
        Public Property DestinationType() As String
    End Class

#End Region

    Public Class SymbrioMainProject
        Public Property CompanyCode() As String
        Public Property DivisionCode() As String
        Public Property MainProjectNo() As String
        Public Property MainProjectName() As String
        ''' <summary>
        ''' Written as the element PLCode, whose spelling differs from the property name.
        ''' </summary>
        <XmlElement("PLCode")>
        Public Property PlCode() As String
        Public Property EmploymentNo() As String

        ''' <summary>
        ''' Active is written as an integer; the start, end and registered dates are plain strings,
        ''' so the caller decides their format.
        ''' </summary>
        Public Property Active() As Integer
        Public Property ActiveStart() As String
        Public Property ActiveEnd() As String
    End Class

    Public Class SymbrioProject
        Public Property CompanyCode() As String
        Public Property DivisionCode() As String
        Public Property MainProjectNo() As String
        Public Property ProjectNo() As String
        Public Property ProjectName() As String
        <XmlElement("PLCode")>
        Public Property PlCode() As String
        Public Property EmploymentNo() As String
        Public Property Active() As Integer
        Public Property ActiveStart() As String
        Public Property ActiveEnd() As String
        Public Property DeliveryAddress() As String
        Public Property DeliveryPostalCode() As String
        Public Property DeliveryCity() As String
        Public Property DeliveryAddressNoteText() As String
        Public Property AccountRef1() As String
        Public Property AccountRef2() As String
        Public Property AccountRef3() As String
        Public Property AccountRef4() As String
        Public Property RegisteredDate() As String
    End Class

End Module
