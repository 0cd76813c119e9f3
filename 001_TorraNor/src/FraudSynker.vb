' Refreshes the supplier_fraud_list table from two web sources: a semicolon-separated CSV file and
' an HTML page whose table rows are scraped. Synk drives the whole run. It downloads both sources
' and empties the table, then inserts CSV rows matched by header name and HTML rows matched by
' cell position, all through parameterised commands on one open connection. GetRows cuts the page
' into row fragments, and GetCells turns each fragment into plain-text cell values. The two URLs
' given to the constructor are the class's only state.
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions
Imports System.Net

Public Class FraudSynker

    ''' <summary>
    ''' _url is the CSV download address and _url2 the HTML page address; both are fixed at
    ''' construction.
    ''' </summary>
    Private ReadOnly _url As String = ""
    Private ReadOnly _url2 As String = ""
    Public Sub New(ByVal url As String, ByVal url2 As String)
        _url = url
        _url2 = url2
    End Sub

    ''' <summary>
    ''' The page and the CSV list are fetched before the table is truncated, so a failed request
    ''' leaves the existing rows in place.
    ''' </summary>
    Public Sub Synk()
        Dim csvUrl As String = _url
        Dim webstream2 As IO.Stream = CType(HttpWebRequest.Create(_url2).GetResponse(), HttpWebResponse).GetResponseStream
        Dim Accessreader2 As New IO.StreamReader(webstream2)
        Dim htlmStr2 As String = Accessreader2.ReadToEnd
        Dim client As WebClient = New WebClient
        ' The CSV is written to a temp file and read back whole. Errors in the parse loop are
        ' caught before the delete below, so the file is removed whether or not parsing succeeded.
        client.DownloadFile(csvUrl, TEMP_FOLDER & "svenskhandelVarningslistan.csv")
        Dim csv As String = My.Computer.FileSystem.ReadAllText(TEMP_FOLDER & "svenskhandelVarningslistan.csv")
        Dim conn As SqlConnection = New SqlConnection(dsn)
        conn.Open()

        ' From here on the table is empty, so a row that fails to insert leaves the list only
        ' partly refilled.
        Dim tDelSql As String = "TRUNCATE TABLE supplier_fraud_list"
        Dim cmd As New SqlCommand(tDelSql, conn)
        cmd.ExecuteNonQuery()

        ' Row 0 is taken as the header, and its names are looked up for every later row. The
        ' column order in the file therefore does not matter, only the header text.
        Dim csvRows() As String = Split(csv, vbCrLf)
        Dim rowNr As Integer = 0
        Dim arrCol() As String
        Dim sql As String = ""
        Try
            For Each row As String In csvRows
                If rowNr = 0 Then
                    arrCol = row.Split(";")
                Else
                    Try
                        Dim row2 = row.Split(";")
                        ' Rows whose field count differs from the header's are skipped without
                        ' logging. For example, the empty string after a final CRLF splits into
                        ' one field and is dropped when the header has several columns.
                        If row2.Count = arrCol.Count Then
                            sql = "INSERT INTO supplier_fraud_list (str_supplier_name, str_supplier_company_name, str_organisation_number, str_bgiro, str_pgiro, str_zip_city, str_mailing_address, str_telephone, str_fax) VALUES ("
                            sql &= "@name, @companyName, @organisationNumber, @bgiro, @pgiro, @zipCity, @mailingAddress, @telephone, @fax"
                            sql &= ")"
                            cmd = New SqlCommand(sql, conn)
                            ' If a header name is absent, IndexOf returns -1 and indexing throws.
                            ' The row handler logs and rethrows, and the outer catch then ends the
                            ' whole CSV stage, so later CSV rows are not inserted while the HTML
                            ' stage still runs.
                            cmd.Parameters.AddWithValue("@name", row2(Array.IndexOf(arrCol, "Namn")))
                            cmd.Parameters.AddWithValue("@companyName", row2(Array.IndexOf(arrCol, "Bolagsnamn")))
                            cmd.Parameters.AddWithValue("@organisationNumber", row2(Array.IndexOf(arrCol, "Org.Nr")))
                            cmd.Parameters.AddWithValue("@bgiro", row2(Array.IndexOf(arrCol, "Bankgiro")))
                            cmd.Parameters.AddWithValue("@pgiro", row2(Array.IndexOf(arrCol, "Plusgiro")))
                            cmd.Parameters.AddWithValue("@zipCity", row2(Array.IndexOf(arrCol, "Postadress")))
                            cmd.Parameters.AddWithValue("@mailingAddress", row2(Array.IndexOf(arrCol, "Gatuadress")))
                            cmd.Parameters.AddWithValue("@telephone", row2(Array.IndexOf(arrCol, "Telefonnummer")))
                            cmd.Parameters.AddWithValue("@fax", row2(Array.IndexOf(arrCol, "Faxnummer")))
                            cmd.ExecuteNonQuery()
                        End If
                    Catch ex As Exception
                        Dim msg As String = String.Format("Error processing row {0}", row)
                        log(msg)
                        Throw New Exception(msg, ex)
                    End Try
                End If
                rowNr += 1
            Next
        Catch ex As Exception
            log(String.Format("Error: Problem parsing result from: {0}. {1}", csvUrl, ex.ToString))
        End Try


        My.Computer.FileSystem.DeleteFile(TEMP_FOLDER & "svenskhandelVarningslistan.csv")

        Try
            Dim trList As New List(Of String)
            ' Each fragment runs from a matched row-start tag through its closing </tr>.
            trList = GetRows(htlmStr2, "<tr.+[odd|even]")
            rowNr = 0
            For Each row As String In trList
                Try
                    Dim tdList As List(Of String) = GetCells(row)

                    For i As Integer = 0 To tdList.Count - 1
                        tdList(i) = tdList(i).Trim
                    Next

                    ' Cells are removed from the highest index down so that each RemoveAt leaves
                    ' the earlier positions unchanged. From nine cells, original cells 2, 3, 6, 7
                    ' and 8 remain, in that order, as indexes 0 to 4. A row with fewer than six
                    ' cells throws here.
                    tdList.RemoveAt(5) 'PassarStängt

                    tdList.RemoveAt(4) 'Sortering

                    tdList.RemoveAt(1) 'UrsprungligtFöretagsnamn

                    tdList.RemoveAt(0) 'Link

                    If Not IsNothing(tdList(2)) Then
                        ' This cell (original cell 6) holds giro numbers separated by whitespace
                        ' and lone dashes. The dash tokens are dropped and the rest joined by
                        ' commas, e.g. "123-4567 - 234-5678" becomes "123-4567,234-5678".
                        Dim tdList2 = Regex.Split(tdList(2), "\s+").ToList()
                        Dim index = 0
                        Do
                            ' The search restarts at the index just removed, because removal
                            ' shifts the following token into that slot.
                            index = tdList2.IndexOf("-", index)
                            If index > -1 Then
                                tdList2.RemoveAt(index)
                            End If
                        Loop While index <> -1

                        tdList(2) = String.Join(",", tdList2)
                    Else
                        tdList(2) = ""
                    End If

                    If Regex.IsMatch(tdList(2), "^-$") Then
                        tdList(2) = ""
                    End If

                    cmd = New SqlCommand()
                    Dim paramNames As New List(Of String)
                    ' One parameter is made per remaining cell, named @p0, @p1 and so on, and
                    ' bound by position to the five listed columns. The insert therefore succeeds
                    ' only when exactly five cells remain.
                    For i As Integer = 0 To tdList.Count - 1
                        Dim paramName As String = "@p" & i
                        paramNames.Add(paramName)
                        cmd.Parameters.AddWithValue(paramName, tdList(i))
                    Next
                    sql = "INSERT INTO supplier_fraud_list (str_supplier_name, str_supplier_company_name, str_bgiro, str_organisation_number, str_zip_city) VALUES (" & String.Join(", ", paramNames) & ")"
                    cmd.CommandText = sql
                    cmd.Connection = conn
                    cmd.ExecuteNonQuery()
                    rowNr += 1
                Catch ex As Exception
                    Dim msg As String = String.Format("Error processing row {0}", row)
                    log(msg)
                    Throw New Exception(msg, ex)
                End Try
            Next
        Catch ex As Exception
            log(String.Format("Error: Problem parsing result from: {0}. {1}", _url2, ex.ToString))
        End Try

        conn.Close()
    End Sub

    Function GetRows(ByVal s As String, Optional ByVal rowStartPattern As String = "<tr>") As List(Of String)
        Dim gs As String = s.Replace(vbCrLf, "")
        gs = gs.Replace(vbCrLf, "")

        Dim cRegex As Regex
        Dim lRegex As Regex
        Dim mRegex As Regex
        Dim mRegex2 As Regex

        cRegex = New Regex("\<!--[^>]*--\>")
        lRegex = New Regex("\<link[^>]*\/\>")
        mRegex = New Regex("\<meta[^>]*\/\>")
        mRegex2 = New Regex("\<!--\[if lt IE \d\]\>.*\<!\[endif\]--\>")
        gs = cRegex.Replace(gs, "")
        gs = lRegex.Replace(gs, "")
        gs = mRegex2.Replace(gs, "")

        Dim rowList As New List(Of String)
        Dim trMatchCollection As MatchCollection = Regex.Matches(s.ToString, rowStartPattern)

        For Each tr As Match In trMatchCollection
            ' The 5 added to the end index is the length of "</tr>", so the closing tag is
            ' included: a match at 100 with "</tr>" at 180 yields the 85 characters from 100 to
            ' 184. If no "</tr>" follows, IndexOf returns -1 and Substring throws.
            Dim nextEndTrIndex As Integer = s.ToString.IndexOf("</tr>", tr.Index, StringComparison.Ordinal)
            Dim row As String = s.ToString.Substring(tr.Index, (nextEndTrIndex + 5) - tr.Index)
            rowList.Add(row.Replace(vbTab, "").Replace(vbCrLf, ""))
        Next

        Return rowList
    End Function

    ''' <summary>
    ''' Pairs opening &lt;td...&gt; and closing &lt;/td&gt; tags in match order, taking matches 0
    ''' and 1, then 2 and 3, as one cell's start and end. It then strips every tag from the text
    ''' between them, e.g. "&lt;td class=x&gt;&lt;a&gt;Acme&lt;/a&gt;&lt;/td&gt;" gives "Acme". Cell
    ''' text is returned untrimmed; Synk trims it.
    ''' </summary>
    Function GetCells(ByVal row As String) As List(Of String)
        Dim cellList As New List(Of String)
        Dim tdNoRegex As New Regex("<.*>")
        Dim tdRegex As New Regex("\<td[^\>]*\>|\<\/td\>")
        Dim tdRegexEnd As New Regex("\<\/td\>")
        Dim startTdCollection As MatchCollection = Regex.Matches(row, "\<td.*\>")
        Dim tdCollection As MatchCollection = tdRegex.Matches(row)
        Dim extractedCell As String

        For i As Integer = 0 To (tdCollection.Count / 2) - 1
            Dim startTagIndex As Integer = tdCollection(i * 2).Index
            Dim EndTagIndex As Integer = tdCollection((i * 2) + 1).Index
            Dim cellLength As Integer = EndTagIndex - startTagIndex

            extractedCell = row.Substring(startTagIndex, cellLength)
            extractedCell = Regex.Replace(extractedCell, "\<[^\>]*\>", "")
            cellList.Add(extractedCell)
        Next
        Return cellList
    End Function

End Class
