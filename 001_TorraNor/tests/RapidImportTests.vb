Imports System.Data.SqlClient
Imports System.Net
Imports System.Net.Sockets

' The dispatcher's "Rapid" import (resource type 13) of an ISO-8859-1 attachment, read as the ANSI code page
' (Windows-1252 under the Latin-1 locale), with a minimal POP3 server on 127.0.0.1:110, the port the code names.
Partial Public Class DispatcherTests

    ''' <summary>
    ''' The "&amp;amp;" entity must come out as a plain "&amp;" in str_invoice_name. The Swedish
    ''' letters check that the attachment is decoded as ISO-8859-1.
    ''' </summary>
    Private Const CaseXml As String = "<?xml version=""1.0"" encoding=""ISO-8859-1""?>" & vbCrLf & "<telepasscases>" & vbCrLf &
        "<telepasscase><huvud><telepassid>7</telepassid><telepasscaseid>TP-4711</telepasscaseid><skapad>2024-03-01 10:15</skapad></huvud>" & vbCrLf &
        "<rader><rad nr=""1""><ledtext>Felets art i korthet</ledtext><data>Läcka i kök</data></rad>" &
        "<rad nr=""2""><ledtext>Fastighetsvärd</ledtext><data>Bostäder &amp; Co</data></rad>" &
        "<rad nr=""3""><ledtext>Kund/Hyresgäst</ledtext><data>Eva Ek</data></rad>" &
        "<rad nr=""4""><ledtext>Adress</ledtext><data>Storgatan 1</data></rad>" &
        "<rad nr=""5""><ledtext>Telefonnummer</ledtext><data>070-1234567</data></rad>" &
        "<rad nr=""6""><ledtext>Lägenhetsnummer</ledtext><data>1101</data></rad>" &
        "<rad nr=""7""><ledtext>Noteringar</ledtext><data>Ring före besök</data></rad>" &
        "<rad nr=""8""><ledtext>Adress</ledtext><data>Storgatan 1</data></rad></rader></telepasscase>" & vbCrLf &
        "</telepasscases>"

    ''' <summary>
    ''' Builds a raw MIME mail to the receiver. Without an attachment it is a plain text mail;
    ''' otherwise it is a two-part multipart/mixed mail whose second part is CaseXml, encoded as
    ''' ISO-8859-1 bytes and then base64 with line breaks.
    ''' </summary>
    Private Shared Function Mail(receiver As String, withAttachment As Boolean) As String
        Dim head = "From: telepass@example.net" & vbCrLf & "To: " & receiver & vbCrLf & "Subject: Case" & vbCrLf & "MIME-Version: 1.0" & vbCrLf
        If Not withAttachment Then Return head & "Content-Type: text/plain" & vbCrLf & vbCrLf & "Nothing here." & vbCrLf
        Return head & "Content-Type: multipart/mixed; boundary=""b1""" & vbCrLf & vbCrLf &
            "--b1" & vbCrLf & "Content-Type: text/plain" & vbCrLf & vbCrLf & "See the attachment." & vbCrLf &
            "--b1" & vbCrLf & "Content-Type: text/xml; name=""case.xml""" & vbCrLf & "Content-Disposition: attachment; filename=""case.xml""" & vbCrLf &
            "Content-Transfer-Encoding: base64" & vbCrLf & vbCrLf &
            Convert.ToBase64String(Text.Encoding.GetEncoding("ISO-8859-1").GetBytes(CaseXml), Base64FormattingOptions.InsertLineBreaks) & vbCrLf &
            "--b1--" & vbCrLf
    End Function

    ''' <summary>Serves one POP3 session with the given mails and returns the commands it received.</summary>
    Private Shared Function ServePop3(listener As TcpListener, mails As String()) As List(Of String)
        Dim commands As New List(Of String)
        Dim accept = listener.AcceptTcpClientAsync()
        ' The dispatcher gets at most 60 seconds to connect. On timeout the empty command list
        ' makes the test's asserts fail instead of hanging the test.
        If Not accept.Wait(60000) Then Return commands
        Using client = accept.Result, stream = client.GetStream()
            ' With a 30-second read timeout, a stalled client makes ReadLine throw instead of
            ' blocking the session forever.
            stream.ReadTimeout = 30000
            Dim reader As New IO.StreamReader(stream, Text.Encoding.ASCII)
            Dim writer As New IO.StreamWriter(stream, Text.Encoding.ASCII) With {.NewLine = vbCrLf, .AutoFlush = True}
            writer.WriteLine("+OK ready")
            ' The session serves at most 50 commands, so it ends even if QUIT never comes.
            For n = 1 To 50
                Dim line = reader.ReadLine()
                If line Is Nothing Then Exit For
                commands.Add(line)
                Dim words = line.Split(" "c)
                ' Val parses the argument, so "RETR 2" gives 2. A missing or non-numeric argument
                ' gives 0, which "known" treats as no such message.
                Dim index = If(words.Length > 1, CInt(Val(words(1))), 0)
                Dim known = index >= 1 AndAlso index <= mails.Length
                Select Case words(0).ToUpperInvariant()
                    Case "CAPA"
                        ' CAPA answers with a multi-line list ended by a lone dot, advertising
                        ' USER and TOP.
                        writer.Write("+OK" & vbCrLf & "USER" & vbCrLf & "TOP" & vbCrLf & "." & vbCrLf)
                    Case "USER", "PASS"
                        writer.WriteLine("+OK")
                    Case "STAT"
                        ' STAT counts characters as the size. That equals bytes here because both
                        ' mails are pure ASCII, the attachment being base64.
                        writer.WriteLine("+OK " & mails.Length & " " & mails.Sum(Function(m) m.Length))
                    Case "TOP", "RETR"
                        If known Then
                            Dim mail = mails(index - 1)
                            ' TOP returns only the headers: the mail up to the first blank line
                            ' plus its four CR/LF characters. The requested line count is ignored.
                            If words(0).ToUpperInvariant() = "TOP" Then mail = mail.Substring(0, mail.IndexOf(vbCrLf & vbCrLf) + 4)
                            ' Lines starting with a dot are doubled, and the reply ends with a
                            ' lone dot line, as POP3 multi-line replies require.
                            writer.Write("+OK" & vbCrLf & mail.Replace(vbCrLf & ".", vbCrLf & "..") & "." & vbCrLf)
                        Else
                            writer.WriteLine("-ERR no such message")
                        End If
                    Case "DELE"
                        ' DELE only acknowledges and removes nothing, so the test checks deletion
                        ' through the recorded commands.
                        writer.WriteLine(If(known, "+OK", "-ERR no such message"))
                    Case "QUIT"
                        writer.WriteLine("+OK")
                        ' QUIT leaves the loop, so the Using block closes the connection before
                        ' the commands are returned.
                        Exit For
                    Case Else
                        writer.WriteLine("-ERR")
                End Select
            Next
        End Using
        Return commands
    End Function

    <Fact>
    Public Sub RapidMailAttachmentBecomesAMatterAndTheMailIsDeleted()
        Dim group = New Random().Next(100000, 900000)
        Dim company = CInt(Execute("insert into company (str_name) values ('Rapid test'); select scope_identity()"))
        Dim config = InsertConfigRow(company, group, 13, Nothing, "127.0.0.1", "rapid", "secret", "Order@Example.com")
        Dim listener As New TcpListener(IPAddress.Loopback, 110)
        listener.Start()
        ' The POP3 session runs on a pool thread so that the dispatcher on this thread can talk to
        ' it.
        Dim pop3 = Task.Run(Function() ServePop3(listener, {Mail("other@example.com", False), Mail("Orders <order@example.com>", True)}))
        Try
            RunDispatcherUntilCompleted(group, config, 60)
        Finally
            ' Stopping the listener in Finally frees port 110 even when the dispatcher run throws.
            listener.Stop()
        End Try

        Dim commands = pop3.Result
        Assert.Contains("USER rapid", commands)
        Assert.Contains("PASS secret", commands)
        Assert.Contains("RETR 2", commands)
        Assert.Contains("DELE 2", commands)
        Assert.DoesNotContain("RETR 1", commands)
        Assert.DoesNotContain("DELE 1", commands)
        ' QUIT must be the last command, so the session ended properly after the deletion.
        Assert.Equal("QUIT", commands.Last())

        Using conn As New SqlConnection(Dsn)
            conn.Open()
            Using reader = New SqlCommand("select id, int_category, str_reference, time_matter, str_description, str_invoice_name, str_contactperson, str_workingsite, " &
                                          "str_contactphone, str_apartment, str_comment, int_status, int_deleted from matter where int_company = " & company, conn).ExecuteReader()
                Assert.True(reader.Read())
                Assert.Equal(7, CInt(reader("int_category")))
                Assert.Equal("TP-4711", reader("str_reference"))
                ' The skapad text "2024-03-01 10:15" must become time_matter with zero seconds.
                Assert.Equal(New Date(2024, 3, 1, 10, 15, 0), CDate(reader("time_matter")))
                Assert.Equal("Läcka i kök", reader("str_description"))
                Assert.Equal("Bostäder & Co", reader("str_invoice_name"))
                Assert.Equal("Eva Ek", reader("str_contactperson"))
                Assert.Equal("Storgatan 1", reader("str_workingsite"))
                Assert.Equal("070-1234567", reader("str_contactphone"))
                Assert.Equal("1101", reader("str_apartment"))
                Assert.Equal("Ring före besök", reader("str_comment"))
                Assert.Equal(0, CInt(reader("int_status")))
                Assert.Equal(0, CInt(reader("int_deleted")))
                ' The id read back after the insert is the one logged.
                Assert.Contains($"rs1(id) = {config} filename = case.xml id from insert = {reader("id")}",
                                IO.File.ReadAllText(MelroroCommon.LOG_FOLDER & "rekylservice-" & DateString & ".log"))
                ' Exactly one matter may exist for the company, so the mail without an attachment
                ' must not have produced one.
                Assert.False(reader.Read())
            End Using
        End Using
        ' The attachment is also saved under the log folder's rapid subfolder. Read back as
        ' ISO-8859-1, it must equal CaseXml character for character.
        Assert.Equal(CaseXml, IO.File.ReadAllText(MelroroCommon.LOG_FOLDER & "/rapid/case.xml", Text.Encoding.GetEncoding("ISO-8859-1")))
    End Sub

End Class
