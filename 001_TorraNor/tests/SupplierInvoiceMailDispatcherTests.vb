Imports System.Configuration

' Supplier-invoice mails (resource type 42) from the central mail API, which a LocalServer plays at
' the address of appSetting SupplierinvoiceMailApiUrl (this project's App.config).
Partial Public Class DispatcherTests

    ''' <summary>A LocalServer on the port of the appSetting's address.</summary>
    Private Shared Function ServerOf(setting As String) As LocalServer
        ' Only the port is taken from the setting; the server gets an empty path prefix.
        Return New LocalServer("", New Uri(ConfigurationManager.AppSettings(setting)).Port)
    End Function

    ''' <summary>Answers one request per reply, in order, with status 200; returns the requests once all are answered.</summary>
    Private Shared Function Serve(server As LocalServer, ParamArray replies As String()) As Task(Of List(Of (PathAndQuery As String, Headers As Specialized.NameValueCollection, Body As String)))
        ' Replies are served one after another, so they must be listed in the order the requests
        ' arrive. A request beyond the list gets no answer.
        Return Task.Run(Async Function()
                            Dim requests As New List(Of (PathAndQuery As String, Headers As Specialized.NameValueCollection, Body As String))
                            For Each reply In replies
                                requests.Add(Await server.ServeOnce(200, reply))
                            Next
                            Return requests
                        End Function)
    End Function

    Private Shared Function InvoiceMail(attachmentName As String, attachment As Byte()) As String
        Dim head = "From: supplier@example.net" & vbCrLf & "To: invoice@example.com" & vbCrLf & "Subject: Invoice" & vbCrLf & "MIME-Version: 1.0" & vbCrLf
        If attachment Is Nothing Then Return head & "Content-Type: text/plain" & vbCrLf & vbCrLf & "No invoice attached." & vbCrLf
        Return head & "Content-Type: multipart/mixed; boundary=""b1""" & vbCrLf & vbCrLf &
            "--b1" & vbCrLf & "Content-Type: text/plain" & vbCrLf & vbCrLf & "Invoice attached." & vbCrLf &
            "--b1" & vbCrLf & "Content-Type: application/octet-stream; name=""" & attachmentName & """" & vbCrLf &
            "Content-Disposition: attachment; filename=""" & attachmentName & """" & vbCrLf & "Content-Transfer-Encoding: base64" & vbCrLf & vbCrLf &
            Convert.ToBase64String(attachment, Base64FormattingOptions.InsertLineBreaks) & vbCrLf & "--b1--" & vbCrLf
    End Function

    <Fact>
    Public Sub SupplierInvoiceMailsPdfsReachTheFolderAndAMailWithoutOneIsRejected()
        Dim group = New Random().Next(100000, 900000)
        Dim company = CInt(Execute("insert into company (str_name) values ('Mail test'); select scope_identity()"))
        Dim folder = Path.Combine(Path.GetTempPath(), "autostore-" & group)
        Directory.CreateDirectory(folder)
        Dim zip As New MemoryStream
        ' The zip holds one PDF and one text file, so only b.pdf should come out of it.
        Using archive As New Ionic.Zip.ZipFile
            archive.AddEntry("b.pdf", Text.Encoding.ASCII.GetBytes("%PDF-b"))
            archive.AddEntry("note.txt", "not an invoice")
            archive.Save(zip)
        End Using
        ' The parameters are the receiving address, the folder the PDFs are saved to, and "lf-",
        ' which starts each saved file name.
        Dim config = InsertConfigRow(company, group, 42, Nothing, "invoice@example.com", folder, "lf-")
        Using server = ServerOf("SupplierinvoiceMailApiUrl")
            ' The first reply lists mail ids 1, 2 and 3 for getmails. Each mail blob is followed
            ' by an empty reply to the setprocessed or setrejected call for that mail.
            Dim requests = Serve(server, "1,2,3,", InvoiceMail("a.pdf", Text.Encoding.ASCII.GetBytes("%PDF-a")), "",
                                 InvoiceMail("fakturor.zip", zip.ToArray()), "", InvoiceMail(Nothing, Nothing), "")
            RunDispatcherUntilCompleted(group, config, 60)
            ' The dispatcher run has already finished, so all seven replies should have been
            ' served within five seconds.
            Assert.True(requests.Wait(5000))
            ' The regex keeps only the action and the id, so other query parameters do not affect
            ' the comparison.
            Assert.Equal({"action=getmails", "action=getmailblob&id=1", "action=setprocessed&id=1", "action=getmailblob&id=2", "action=setprocessed&id=2",
                          "action=getmailblob&id=3", "action=setrejected&id=3"},
                         requests.Result.Select(Function(r) Text.RegularExpressions.Regex.Match(r.PathAndQuery, "action=\w+(&id=\d+)?").Value))
            Assert.Equal("/central/api.asp", requests.Result(0).PathAndQuery.Split("?"c)(0))
            Assert.Contains("emails=invoice@example.com", requests.Result(0).PathAndQuery)
        End Using
        ' Sorting by the last five characters, "a.pdf" and "b.pdf", fixes the order whatever
        ' number the names carry.
        Dim files = Directory.GetFiles(folder).Select(Function(f) Path.GetFileName(f)).OrderBy(Function(f) f.Substring(f.Length - 5)).ToArray()
        Assert.Equal(2, files.Length)
        ' A saved name is the prefix, "mail-", a number, a dash and the attachment's own name.
        Assert.Matches("^lf-mail-\d+-a\.pdf$", files(0))
        Assert.Matches("^lf-mail-\d+-b\.pdf$", files(1))
        Assert.Equal("%PDF-b", File.ReadAllText(Path.Combine(folder, files(1))))
    End Sub

End Class
