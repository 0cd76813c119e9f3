' Works out the date a sync should fetch changes from, reading either the current rs1 record or an
' external_sync_config. A resync starts from 1970 and first deletes the company's rows in the
' target table, except rows flagged int_nodelete and except for the article table. A normal run
' starts 30 minutes before the last run, or from 1970 when time_sync is empty.
Imports JalraTor

Partial Module MelroroFortnox3

    Private Function initSync(resync As Boolean, table As String) As Date
        If resync Then
            log("resync")
            initSync = New Date(1970, 1, 1, 0, 0, 0, 0).ToLocalTime
            If table <> "article" Then
                Dim cmd As New SqlClient.SqlCommand("DELETE FROM " & table & " WHERE isnull(int_nodelete, 0) = 0 and int_company = @int_company", conn2)
                cmd.Parameters.AddWithValue("@int_company", rs1.Item("int_company"))
                cmd.ExecuteNonQuery()
            End If
        Else
            ' Example: a time_lastrun of 10:00 gives 09:30, so changes near the end of the
            ' previous run are fetched again.
            initSync = If(IsDBNull(rs1.Item("time_sync")), New Date(1970, 1, 1, 0, 0, 0, 0).ToLocalTime, rs1.Item("time_lastrun").AddMinutes(-30))
        End If
    End Function

    Private Function initSync(syncConfig As external_sync_config, resync As Boolean, table As String) As Date
        If resync Then
            log("resync")
            initSync = New Date(1970, 1, 1, 0, 0, 0, 0).ToLocalTime
            If table <> "article" Then
                Dim cmd As New SqlClient.SqlCommand("DELETE FROM " & table & " WHERE isnull(int_nodelete, 0) = 0 and int_company = @int_company", conn2)
                cmd.Parameters.AddWithValue("@int_company", If(CObj(syncConfig.int_company), DBNull.Value))
                cmd.ExecuteNonQuery()
            End If
        Else
            initSync = If(syncConfig.time_sync Is Nothing, New Date(1970, 1, 1, 0, 0, 0, 0).ToLocalTime, syncConfig.time_lastrun.Value.AddMinutes(-30))
        End If
    End Function

End Module
