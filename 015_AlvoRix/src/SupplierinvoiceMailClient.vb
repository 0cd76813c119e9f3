' Talks to a central mail service by HTTP GET query strings: it lists pending mails, fetches a
' mail's raw bytes, and marks a mail as processed or rejected, sending apiHash as the "hash" field
' on every call. Fetched mails are parsed with OpenPop, and an attachment counts as valid when its
' file name ends in .pdf or .zip. Zip attachments are unpacked so that their PDFs land in a target
' folder. Mails without a valid attachment get rejection messages over SMTP, built from the
' constructor's SMTP settings. The methods share only these settings, the log action and
' FileDictionary.
Imports System.IO
Imports System.Net.Mail
Imports System.Text.RegularExpressions
Imports OpenPop.Mime

Public Class SupplierinvoiceMailClient

    ''' <summary>
    ''' Logger from the constructor, which may be Nothing. ExtractValidInvoiceFilesFromArchive and
    ''' SendRejectionMails invoke it without a check, so callers of those two must supply one.
    ''' </summary>
    Dim log As Action(Of String)

    Public Property smtpserver As String
    Public Property smtpserver_username As String
    Public Property smtpserver_password As String
    ''' <summary>
    ''' Sent as the "hash" query field on each call to the mail service.
    ''' </summary>
    Public Property apiHash As String
    Public Property resourceType As Integer
    ''' <summary>
    ''' Not set by the constructor. SendRejectionMails picks invoice wording when this is True and
    ''' checks it before resourceTypeContract, so invoice wording wins if both are True.
    ''' </summary>
    Public Property resourceTypeSupplierinvoice As Boolean
    Public Property resourceTypeContract As Boolean
    ''' <summary>
    ''' Maps a mail id to the .eml name that GetRawMailData wrote, or to an empty string when
    ''' nothing was saved. Dictionary.Add throws on a duplicate key, so fetching the same id twice
    ''' on one instance fails.
    ''' </summary>
    Public Property FileDictionary As Dictionary(Of String, String)
    ' The central mail service: appSetting SupplierinvoiceMailApiUrl of the program's config file, by default the real one.
    Private ReadOnly apiUrl As String = If(System.Configuration.ConfigurationManager.AppSettings("SupplierinvoiceMailApiUrl"), "https://central.example/api.asp")

    Sub New(smtpServer As String, smtpUsername As String, smtpPassword As String, apiHash As String, resourceType As Integer, Optional logAction As Action(Of String) = Nothing)
        Me.log = logAction
        Me.smtpserver = smtpServer
        Me.smtpserver_username = smtpUsername
        Me.smtpserver_password = smtpPassword
        Me.apiHash = apiHash
        Me.resourceType = resourceType

        ' Created here so that GetRawMailData can add to it straight away.
        Me.FileDictionary = New Dictionary(Of String, String)
    End Sub

    ''' <summary>
    ''' Sends action=getmails with system_id, emails and hash, then splits the reply on commas and
    ''' drops empty pieces. For example, "12,15," gives {"12","15"}, and an empty reply gives an
    ''' empty array. WebClient errors reach the caller.
    ''' </summary>
    Public Function GetAllMails(systemid As String, mailAddresses As String) As String()
        Dim client As New System.Net.WebClient
        client.BaseAddress = apiUrl
        client.QueryString.Add("action", "getmails")
        client.QueryString.Add("system_id", systemid)
        client.QueryString.Add("emails", mailAddresses)
        client.QueryString.Add("hash", apiHash)

        ' An empty relative address requests BaseAddress itself, with the QueryString appended.
        Dim mailstring As String = client.DownloadString("")
        Dim mailArray As String() = mailstring.Split(","c)

        Dim returnStrings As String()
        returnStrings = mailArray.Where(Function(str) str <> "").ToArray

        Return returnStrings
    End Function

    ''' <summary>
    ''' Downloads the mail blob and returns the bytes exactly as received. When saveFolder is given,
    ''' the mail is also written as an .eml file. saveFolder is joined by plain concatenation, so it
    ''' needs a trailing separator.
    ''' </summary>
    Public Function GetRawMailData(id As Integer, Optional saveFolder As String = Nothing) As Byte()

        Dim client As New System.Net.WebClient
        client.BaseAddress = apiUrl
        client.QueryString.Add("action", "getmailblob")
        client.QueryString.Add("id", id)
        client.QueryString.Add("hash", apiHash)


        Dim imageBytes As Byte() = client.DownloadData("")
        Dim fileName As String = ""
        If saveFolder IsNot Nothing Then
            ' Get filePart from the OpenPop dll, load it from the byteArray
            Dim fileMessage As New OpenPop.Mime.Message(imageBytes)
            Randomize()
            ' Int(9000 * Rnd()) gives 0 to 8999, and adding 1000 gives 1000 to 9999. The result is
            ' always four digits, so Right keeps all of it. For example, Rnd 0.5 gives 4500 + 1000
            ' = 5500 and a name like "yyyyMMdd.HHmmss-5500.eml".
            Dim st As String = (CInt(Int(9000 * Rnd())) + 1000).ToString

            fileName = DateTime.Now.ToString("yyyyMMdd.HHmmss") & "-" & Right(st, 4) & ".eml"
            ' FileMode.Create overwrites an existing file, which happens when two saves in the
            ' same second draw the same number.
            Dim fs As FileStream = File.Open(saveFolder & fileName, FileMode.Create)
            Dim bw As BinaryWriter = New BinaryWriter(fs)
            bw.Write(fileMessage.RawMessage)
            bw.Close()
        End If
        ' Records the id even when nothing was saved, in which case the value is an empty string.
        FileDictionary.Add(id, fileName)
        Return imageBytes
    End Function

    ''' <summary>
    ''' Sends action=setprocessed. The service's reply is read but not passed back to the caller.
    ''' </summary>
    Public Function SetMailAsProcessed(id As Integer)
        Dim client As New System.Net.WebClient
        client.BaseAddress = apiUrl
        client.QueryString.Add("action", "setprocessed")
        client.QueryString.Add("id", id)
        client.QueryString.Add("hash", apiHash)
        Dim res As String = client.DownloadString("")
    End Function

    ''' <summary>
    ''' Sends action=setrejected and returns the service's reply text unchanged.
    ''' </summary>
    Public Function SetMailAsRejected(id As Integer) As String
        Dim client As New System.Net.WebClient
        client.BaseAddress = apiUrl
        client.QueryString.Add("action", "setrejected")
        client.QueryString.Add("id", id)
        client.QueryString.Add("hash", apiHash)
        Dim res As String = client.DownloadString("")
        Return res
    End Function

    Private Function SendRequest(queryDictionary As Dictionary(Of String, String))

        Using client As New Net.Http.HttpClient
            client.BaseAddress = New Uri(apiUrl)
            client.DefaultRequestHeaders.Accept.Clear()

            ' content posting doesn't work right in VB so create a url encoded query string to pass
            ' instead of doing client.PostAsync
            Dim fields() As String = queryDictionary.Select(Function(kvp) String.Format("{0}={1}", kvp.Key, kvp.Value)).ToArray
            ' Pairs are joined as "key=value" with "&" and no encoding, so {action: getmails, id:
            ' 5} becomes "action=getmails&id=5".
            Dim qs As String = String.Join("&", fields)

        End Using

    End Function

    ''' <summary>
    ''' Keeps only the attachments that ValidMessagePart accepts, in their original order.
    ''' </summary>
    Public Function GetValidMessageParts(message As Message) As List(Of MessagePart)
        Return message.FindAllAttachments().Where(Function(part) ValidMessagePart(part)).ToList()
    End Function

    ''' <summary>
    ''' The name is lowercased first, so ".PDF" and ".Zip" match. The pattern is anchored at the
    ''' end, so a name like "a.pdf.txt" is rejected.
    ''' </summary>
    Private Function ValidMessagePart(part As OpenPop.Mime.MessagePart)
        Return (Regex.IsMatch(part.FileName.ToLower, "\.pdf$") _
                Or Regex.IsMatch(part.FileName.ToLower, "\.zip$"))
    End Function

    Private Function ExtractInvoiceFilesFromZip(part As OpenPop.Mime.MessagePart)

    End Function

    ''' <summary>
    ''' Returns True when at least one attachment ends in .pdf or .zip. It returns False when there
    ''' are no such attachments, and also when parsing or anything else in the Try throws.
    ''' </summary>
    Public Function ValidInvoiceMail(fileData As Byte()) As Boolean
        Dim res As Boolean = False

        Try
            Dim fileMessage As New OpenPop.Mime.Message(fileData)

            Dim attchments As List(Of MessagePart)

            attchments = fileMessage.FindAllAttachments()

            For Each part In attchments
                If Not Regex.IsMatch(part.FileName.ToLower, "\.pdf$") _
                And Not Regex.IsMatch(part.FileName.ToLower, "\.zip$") Then
                    Continue For
                End If
                Dim fileName As String = ""
                If Regex.IsMatch(part.FileName.ToLower, "\.pdf$") Then
                    fileName = Guid.NewGuid().ToString() & ".pdf"
                End If


                res = True
            Next
        Catch ex As Exception
            res = False
        End Try

        Return res
    End Function

    ''' <summary>
    ''' Writes the zip attachment into tempFolder/zip/, extracts it into tempFolder/extracted/,
    ''' moves the PDFs found there into targetFolder and deletes the other files. Returns the number
    ''' of PDFs moved.
    ''' </summary>
    Public Function ExtractValidInvoiceFilesFromArchive(attachment As MessagePart, tempFolder As String, targetFolder As String, filterString As String) As Integer
        'Also handle zip files
        log.Invoke("process zip")
        Dim noOfFiles As Integer = 0

        log.Invoke("Create zip folder if not exists")
        Dim zipDir As String = tempFolder & "/zip/"
        If Not Directory.Exists(zipDir) Then
            Directory.CreateDirectory(zipDir)
        End If

        log.Invoke("Create extraction folder if not exists")
        Dim extractDir As String = tempFolder & "/extracted/"
        If Not Directory.Exists(extractDir) Then
            Directory.CreateDirectory(extractDir)
        End If

        ' Clears files left over from an earlier run so they are not moved or counted again.
        ' Subfolders are left in place.
        For Each fileName As String In Directory.GetFiles(extractDir)
            File.Delete(fileName)
        Next

        log.Invoke("Save the zip file to the zip folder")
        ' Path.GetFileName strips any folder part of the attachment name, so the archive is always
        ' written inside zipDir.
        Dim zipFileName As String = Path.GetFileName(attachment.FileName)
        Dim zipPath As String = zipDir & "/" & zipFileName


        'Save the zip file to the zip folder
        File.WriteAllBytes(zipPath, attachment.Body)

        log.Invoke("Extract the zip file into the extracted folder")
        Using zipFile As Ionic.Zip.ZipFile = Ionic.Zip.ZipFile.Read(zipPath)

            Dim extractRoot As String = Path.GetFullPath(extractDir)
            For Each entry As Ionic.Zip.ZipEntry In zipFile.Entries
                ' Each entry is resolved to a full path and skipped unless that path starts with
                ' the extraction root. For example, "../x.pdf" resolves outside the root and is
                ' never extracted.
                Dim entryPath As String = Path.GetFullPath(Path.Combine(extractRoot, entry.FileName))
                If Not entryPath.StartsWith(extractRoot, StringComparison.OrdinalIgnoreCase) Then
                    Continue For
                End If
                ' An entry keeps its folders under extractDir. The scan below reads only top-level
                ' files, so PDFs stored in folders inside the archive are neither moved nor
                ' counted.
                entry.Extract(extractDir)
            Next

        End Using

        log.Invoke("Move the pdf files to the in folder for autostore")
        Dim extractedDir As New DirectoryInfo(extractDir)
        For Each extractedFile As FileInfo In extractedDir.GetFiles()
            ' The extension is compared in lowercase, so ".PDF" also counts as a PDF.
            If Not extractedFile.Extension.ToLower = ".pdf" Then
                ' Delete everything not a pdf
                Try
                    File.Delete(extractedFile.FullName)
                Catch ex As Exception
                    ' A failed delete is logged and the loop goes on. A failed move, by contrast,
                    ' is not caught and ends the method.
                    log.Invoke("ERROR deleting file " & extractedFile.FullName)
                    log.Invoke(ex.Message)
                End Try
            Else
                ' move the file
                File.Move(extractedFile.FullName, targetFolder & "/" & filterString & "mail-" &
                            DateTime.Now.ToString("yyyyMMddHmmss") & "-" & extractedFile.Name)
                ' The count rises only after File.Move succeeds. The new name is filterString +
                ' "mail-" + a timestamp + "-" + the original name. The "H" format has no leading
                ' zero, so at 9 o'clock the hour adds one digit rather than two.
                noOfFiles += 1
            End If
        Next

        log.Invoke("Remove the zip")
        ' Only the saved archive is removed here. If an earlier step throws, the archive stays in
        ' the zip folder.
        File.Delete(zipPath)

        Return noOfFiles
    End Function

    Public Function CreateRejectionMail(from As MailAddress, recipeant As MailAddress, subject As String, body As String) As System.Net.Mail.MailMessage
        ' Only the Address strings are passed on, so any display names on the two MailAddress
        ' values are dropped.
        Dim msg As New System.Net.Mail.MailMessage(from.Address, recipeant.Address, subject, body)
        Return msg
    End Function

    Public Function GetRejectMessages(resourceType As Integer) As Dictionary(Of String, String)
        Dim messageDict As Dictionary(Of String, String)

        ' CStr of an Integer always yields digits, so the empty case never matches. Both branches
        ' build the same three keys with empty texts.
        Select Case CStr(resourceType)
            Case ""
                messageDict = New Dictionary(Of String, String) From {
                    {"sender", ""},
                    {"support", ""},
                    {"systemManager", ""}
                }
            Case Else
                messageDict = New Dictionary(Of String, String) From {
                    {"sender", ""},
                    {"support", ""},
                    {"systemManager", ""}
                }
        End Select
        Return messageDict
    End Function

    ''' <summary>
    ''' Sends a rejection to the original sender, to support when toSupport is True, and to each
    ''' address in adminEmailSystemManager. One of the two resourceType flags must be set, otherwise
    ''' the messages stay unset and the attempt ends in the logged catch. All errors inside the Try
    ''' are logged instead of thrown.
    ''' </summary>
    Public Sub SendRejectionMails(message As OpenPop.Mime.Message, emailFileName As String, rawMailData As Byte(), systemMail As String, systemName As String, adminEmailSystemManager As String, Optional toSupport As Boolean = True)
        Dim recipients As New List(Of OpenPop.Mime.Header.RfcMailAddress)
        recipients.AddRange(message?.Headers?.To)
        recipients.AddRange(message?.Headers?.Cc)

        ' The To and Cc addresses, joined with ", ", name the intended recipients in the log and
        ' in the message texts.
        Dim targetPerson As String = Join(recipients.Select(Function(item) item.Address).ToArray(), ", ")
        log.Invoke("Rejected a supplier invoice from " & message?.Headers?.From?.Address & " to " & targetPerson)

        Dim emailBody As String
        Try
            ' Every text version of the body, plain and HTML, is saved into one stream in order
            ' and read back as a single string, which is quoted in the sender and support
            ' messages.
            Dim bodyParts As List(Of MessagePart) = message.FindAllTextVersions
            Dim stream As New MemoryStream
            For Each part As MessagePart In bodyParts
                part.Save(stream)
            Next

            ' Rewinds the stream after writing; without this, ReadToEnd would start at the end and
            ' return an empty string.
            stream.Position = 0

            emailBody = New StreamReader(stream).ReadToEnd

            Dim mail As System.Net.Mail.MailMessage
            Dim senderMail As Net.Mail.MailMessage
            Dim systemManagerMail As Net.Mail.MailMessage

            If resourceTypeSupplierinvoice Then
                'Send to sender and support
                mail = New System.Net.Mail.MailMessage(systemMail, message.Headers.From.Address, String.Format("Feleaktig faktura via E-post - {0}", systemName),
                    String.Format("E-postade fakturor måste innehålla minst en pdf-faktura eller minst en zip-fil med pdf-fakturor. Vänligen kontakta avsändaren för att utreda vad som kan orsaka detta fel.{0}{1}Originalmedelandet:{2}{3}", vbCrLf, vbCrLf, vbCrLf, emailBody))
                senderMail = New System.Net.Mail.MailMessage(systemMail, "Support <support@vendor.example>", String.Format("Felaktig leverantörsfaktura - {0}", systemName),
                    String.Format("Felaktig leverantörsfaktura från {0} to {1}{2}{3}E-postade fakturor måste innehålla minst en pdf-faktura eller minst en zip-fil med pdf-fakturor.{4}{5}Originalmeddelandet:{6}", message.Headers.From.Address, targetPerson, vbCrLf, vbCrLf, vbCrLf, vbCrLf, emailBody))
            ElseIf resourceTypeContract Then
                'Send to sender and support
                mail = New System.Net.Mail.MailMessage(systemMail, message.Headers.From.Address, String.Format("Feleaktigt avtal via E-post - {0}", systemName),
                    String.Format("E-postade avtal måste innehålla minst ett pdf-avtal eller minst en zip-fil med pdf-avtal. Vänligen kontakta avsändaren för att utreda vad som kan orsaka detta fel.{0}{1}Originalmedelandet:{2}{3}", vbCrLf, vbCrLf, vbCrLf, emailBody))
                senderMail = New System.Net.Mail.MailMessage(systemMail, "Support <support@vendor.example>", String.Format("Felaktigt avtal - {0}", systemName),
                    String.Format("Felaktigt avtal från {0} to {1}{2}{3}E-postade avtal måste innehålla minst ett pdf-avtal eller minst en zip-fil med pdf-avtal.{4}{5}Originalmeddelandet:{6}", message.Headers.From.Address, targetPerson, vbCrLf, vbCrLf, vbCrLf, vbCrLf, emailBody))
            End If


            If Trim(adminEmailSystemManager) <> "" Then
                systemManagerMail = New Net.Mail.MailMessage
                systemManagerMail.From = New Net.Mail.MailAddress(systemMail)
                ' The list is split on ";" and each entry is trimmed, so "a; b" gives two
                ' recipients. An empty entry, such as one after a trailing ";", makes To.Add
                ' throw, and then no mail is sent.
                Dim eMails() = Split(adminEmailSystemManager, ";")
                For Each eMail In eMails
                    systemManagerMail.To.Add(Trim(eMail))
                Next
                If resourceTypeSupplierinvoice Then
                    systemManagerMail.Subject = "Felaktig leverantörsfaktura - " & systemName
                    systemManagerMail.Body = String.Format("Felaktig leverantörsfaktura från {0} to {1}{2}{3}E-postade fakturor måste innehålla minst en pdf-faktura eller minst en zip-fil med pdf-fakturor.", message.Headers.From.Address, targetPerson, vbCrLf, vbCrLf)

                ElseIf resourceTypeContract Then
                    systemManagerMail.Subject = "Felaktigt avtal - " & systemName
                    systemManagerMail.Body = String.Format("Felaktigt avtal från {0} to {1}{2}{3}E-postade avtal måste innehålla minst ett pdf-avtal eller minst en zip-fil med pdf-avtal.", message.Headers.From.Address, targetPerson, vbCrLf, vbCrLf)
                End If

                ' With system managers, each of the three messages carries the whole raw mail as
                ' emailFileName. Each copy has its own MemoryStream, so no two messages read from
                ' the same stream position.
                Dim data As Net.Mail.Attachment
                data = New Net.Mail.Attachment(New MemoryStream(rawMailData), emailFileName)
                data.ContentDisposition.FileName = emailFileName
                systemManagerMail.Attachments.Add(data)

                Dim data2 As Net.Mail.Attachment
                data2 = New Net.Mail.Attachment(New MemoryStream(rawMailData), emailFileName)
                data2.ContentDisposition.FileName = emailFileName
                senderMail.Attachments.Add(data2)

                Dim data3 As Net.Mail.Attachment
                data3 = New Net.Mail.Attachment(New MemoryStream(rawMailData), emailFileName)
                data3.ContentDisposition.FileName = emailFileName
                mail.Attachments.Add(data3)
            Else
                ' Send email to Support and Sender with attachment

                'add attachments to the email
                For Each part As MessagePart In message.FindAllAttachments


                    ' Without system managers, the original attachments are copied one by one to
                    ' the sender and support messages instead of the raw mail.
                    Dim filedata As Byte() = part.Body
                    Dim attach As Net.Mail.Attachment
                    attach = New Net.Mail.Attachment(New MemoryStream(filedata), part.FileName)

                    attach.ContentDisposition.FileName = part.FileName
                    senderMail.Attachments.Add(attach)

                    Dim attach2 As Net.Mail.Attachment
                    attach2 = New Net.Mail.Attachment(New MemoryStream(filedata), part.FileName)
                    attach2.ContentDisposition.FileName = part.FileName
                    mail.Attachments.Add(attach2)


                Next
            End If

            ' One SmtpClient sends every message. Credentials are set only when the username or
            ' password is non-blank, and blank values send without them.
            Using smtpserv As New System.Net.Mail.SmtpClient(smtpserver)
            If Trim(smtpserver_username) <> "" Or Trim(smtpserver_password) <> "" Then
                smtpserv.Credentials = New System.Net.NetworkCredential(smtpserver_username, smtpserver_password)
            End If

            'send the message
            smtpserv.Send(mail)

            ' Sends run in order, so a failure on the sender message skips the support and manager
            ' messages.
            If toSupport Then
                smtpserv.Send(senderMail)
            End If

            ' Uses the same test as the one that built systemManagerMail, so this send only
            ' happens when that message exists.
            If Trim(adminEmailSystemManager) <> "" Then
                smtpserv.Send(systemManagerMail)
            End If
            End Using

        Catch ex As Exception
            log.Invoke("Rejection mail error - " & ex.Message)
        End Try
    End Sub

End Class
