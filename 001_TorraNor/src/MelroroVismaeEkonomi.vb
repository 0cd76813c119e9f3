' Converts dates to seconds since 1970 taken in local time, and chooses where a table sync starts,
' deleting that company's deletable rows when a full resync is requested.
Partial Module MelroroVismaeEkonomi

    Public epoch As Date = New DateTime(1970, 1, 1, 0, 0, 0).ToLocalTime()

    ''' <summary>
    ''' With resync, the start is 1970 after the deletion; otherwise it is the row's time_sync,
    ''' falling back to 1970 when that is null.
    ''' </summary>
    Private Function initSync(resync As Boolean, table As String) As Date
        If resync Then
            MelroroCommon.log("resync")

            initSync = New DateTime(1970, 1, 1, 0, 0, 0, 0).ToLocalTime()
            Dim dl11 As New SqlClient.SqlCommand("DELETE FROM " & table & " WHERE isnull(int_nodelete, 0) = 0 and int_company = @int_company", conn2)
            dl11.Parameters.AddWithValue("@int_company", rs1("int_company"))
            dl11.ExecuteNonQuery()

        Else
            initSync = If(IsDBNull(rs1("time_sync")), New DateTime(1970, 1, 1, 0, 0, 0, 0).ToLocalTime(), rs1("time_sync"))
        End If
    End Function

    Private Function dateToTimestamp(value As DateTime) As Integer
        Dim timeDiff As TimeSpan
        timeDiff = value - New DateTime(1970, 1, 1, 0, 0, 0, 0).ToLocalTime()
        ' Fractional seconds are dropped, so 1 day 2 h 3 min 4.9 s gives 93784.
        Return timeDiff.Days * 24 * 60 * 60 + timeDiff.Hours * 60 * 60 + timeDiff.Minutes * 60 + timeDiff.Seconds
    End Function

    ''' <summary>
    ''' Converting TotalSeconds rounds instead of truncating, so 4.9 s gives 5 here but 4 from
    ''' dateToTimestamp.
    ''' </summary>
    Public Function convertToTimeStamp(value As DateTime) As Long
        'create Timespan by subtracting the value provided from
        'the Unix Epoch
        Dim span As TimeSpan = (value - epoch)

        'return the total seconds (which is a UNIX timestamp)
        Return CType(span.TotalSeconds, Long)
    End Function

End Module
