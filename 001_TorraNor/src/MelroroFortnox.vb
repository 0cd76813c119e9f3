' Sends XML requests to a remote PHP service and converts dates for incremental sync. Both request
' functions build the URL from the current rs1 row: the base from str_parameter1, then method &
' ".php", then db and token from str_parameter2 and str_parameter3. FNRequestSet posts XML as a
' form field and turns an "error" root into an exception through handleFNError. FNRequestGet only
' logs an "error" root and still returns the document. initSync picks a sync's lower time bound,
' and the timestamp functions turn such times into Unix seconds.
Imports JalraTor
Imports System.Security.Cryptography
Imports System.Text
Imports System.IO
Imports System.Net
Imports System.Transactions
Imports System.Web
Imports System.Xml.Linq
Imports FortnoxAPILibrary
Imports System.Collections.Specialized
Imports System.Security
Partial Module MelroroFortnox
    ''' <summary>
    ''' The 1970 value has no kind, so ToLocalTime treats it as UTC. Subtracting a local time from
    ''' it therefore yields seconds since the Unix epoch.
    ''' </summary>
    Public epoch As DateTime = New DateTime(1970, 1, 1, 0, 0, 0).ToLocalTime() 'Set start date for unix time conversion
    Dim timeStart As DateTime

    Public Function FNRequestSet(xml As String, method As String, Optional ByVal urlParams As Dictionary(Of String, String) = Nothing) As XDocument
        Dim database As String = rs1.Item("str_parameter2")
        Dim password As String = rs1.Item("str_parameter3")
        'Build url
        Dim theQue As String = rs1.Item("str_parameter1") & method & ".php?db=" & database & "&token=" & password
        ' Keys and values are appended as given, so callers must pass text that is already
        ' URL-ready.
        If urlParams IsNot Nothing Then
            For Each kvp In urlParams
                theQue &= "&" & kvp.Key & "=" & kvp.Value
            Next
        End If

        Dim encoding As New UTF8Encoding()
        Dim postData As New StringBuilder()
        Dim nameValues As New NameValueCollection()
        nameValues.Add("xml", xml.ToString)
        ' The collection holds only "xml", so the body is always exactly xml=<url-encoded xml>.
        For Each key As String In nameValues.Keys
            If (postData.Length > 0) Then
                postData.Append("&")
            End If
            postData.Append((key & "=" + HttpUtility.UrlEncode(nameValues.Get(key))))
        Next
        Dim byteData() As Byte = encoding.GetBytes(postData.ToString)
        Dim theReq As HttpWebRequest = DirectCast(WebRequest.Create(theQue), HttpWebRequest)
        theReq.Method = "POST"
        theReq.ContentType = "application/x-www-form-urlencoded"
        theReq.ContentLength = byteData.Length
        Dim postStream As Stream = Nothing
        ' If the connection fails, the URL and body are logged before rethrowing.
        Try
            postStream = theReq.GetRequestStream
        Catch ex As Exception
            log("ERROR: FNRequestSet URL: " & theQue & ", Data: " & postData.ToString)
            log("Exception: " & ex.Message)
            Throw
        End Try

        postStream.Write(byteData, 0, byteData.Length)
        postStream.Close()

        Dim theResp As WebResponse = theReq.GetResponse()
        Dim continueStream As Stream = theResp.GetResponseStream()
        Dim continueReader As StreamReader = New StreamReader(continueStream)
        Dim xmlDoc As XDocument = XDocument.Parse(continueReader.ReadToEnd())
        theResp.Close()
        ' handleFNError always throws, so an error reply never reaches the caller.
        If ("error").Equals(xmlDoc.Root.Name.ToString) Then
            MelroroCommon.log("ERROR: FNRequestSet URL: " & theQue & ", Data: " & postData.ToString)
            MelroroCommon.log(xmlDoc.ToString)
            handleFNError(xmlDoc.ToString, "export")
        End If
        Return xmlDoc
    End Function

    Public Function FNRequestGet(method As String, ByRef args As Dictionary(Of String, String)) As XDocument
        ' Records this call's start time in module state.
        timeStart = DateTime.Now
        Dim database As String = rs1.Item("str_parameter2")
        Dim password As String = rs1.Item("str_parameter3")
        'Build url
        Dim theQue As String = rs1.Item("str_parameter1") & method & ".php?db=" & database & "&token=" & password
        Dim sString As String = ""
        For Each arg In args
            sString &= "&" & arg.Key & "=" & arg.Value
        Next
        theQue += sString
        Dim retStr As String = ""
        Try
            Dim theReq As HttpWebRequest = DirectCast(WebRequest.Create(theQue), HttpWebRequest)
            Dim theResp As WebResponse = theReq.GetResponse()
            Dim continueStream As Stream = theResp.GetResponseStream()
            Dim continueReader As StreamReader = New StreamReader(continueStream)
            retStr = continueReader.ReadToEnd()
            theResp.Close()
        Catch exp As Exception
            log("Error: FNRequestGet - url: " & theQue & " Exception: " & exp.Message)
            Throw
        End Try

        Dim xmlDoc As XDocument = XDocument.Parse(retStr)
        ' Unlike FNRequestSet, an error document is returned to the caller, who must check the
        ' root name.
        If ("error").Equals(xmlDoc.Root.Name.ToString) Then
            MelroroCommon.log("ERROR: FNRequestGet URL: " & theQue)
            MelroroCommon.log(xmlDoc.ToString)
        End If
        Return xmlDoc
    End Function

    Private Function initSync(resync As Boolean, table As String) As DateTime
        Dim lastSync As DateTime
        ' A resync deletes the company's rows, keeping those whose int_nodelete is nonzero; a null
        ' counts as zero. It returns the epoch so that everything is fetched again.
        If resync Then
            lastSync = New DateTime(1970, 1, 1, 0, 0, 0, 0).ToLocalTime()
            Dim sqlCmd4 As New SqlClient.SqlCommand("DELETE FROM " & table & " WHERE isnull(int_nodelete, 0) = 0 and int_company = @company", conn2)
            sqlCmd4.Parameters.AddWithValue("@company", rs1.Item("int_company"))
            sqlCmd4.ExecuteNonQuery()
        Else
            ' A null time_sync also falls back to the epoch, meaning a full fetch.
            lastSync = If(IsDBNull(rs1.Item("time_sync")), New DateTime(1970, 1, 1, 0, 0, 0, 0).ToLocalTime(), rs1.Item("time_sync"))
        End If
        Return lastSync
    End Function

    Private Function dateToTimestamp(dateTime As DateTime) As Integer
        Dim timeSpan As TimeSpan = (dateTime - New DateTime(1970, 1, 1, 0, 0, 0, 0).ToLocalTime())
        ' Only the whole components are summed, so milliseconds are dropped. For example, 1 day, 2
        ' hours and 5.7 s gives 86400 + 7200 + 5 = 93605.
        Return CInt(timeSpan.Days * 24 * 60 * 60 + timeSpan.Hours * 60 * 60 + timeSpan.Minutes * 60 + timeSpan.Seconds)
    End Function

    Public Function convertToTimeStamp(value As DateTime) As Int64
        'Create Timespan by subtracting the value provided from
        'the Unix Epoch
        Dim Span As TimeSpan = (value - epoch)

        'Return the total seconds (which is a UNIX timestamp)
        If (Span.TotalSeconds) < 0 Then Return 0
        ' Times before the epoch return 0. CLng rounds fractional seconds to even, so 1.5 s gives
        ' 2 and 2.5 s gives 2.
        Return CLng(Span.TotalSeconds)
    End Function

    Public Sub handleFNError(xml As String, Optional ByVal type As String = "import")
        log("HandleFNError")
        ' The message carries the raw XML and the given direction; FNRequestSet passes "export".
        Throw New Exception("FN " & type & ": Fel #" & xml)
    End Sub


End Module
