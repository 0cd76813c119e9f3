Imports System.Data.SqlClient

Partial Module MelroroSyncHandler

    ''' <summary>
    ''' Sends the current row's company queue of the given object types, with the retry backoff of the
    ''' other export queues, through processEntry (which reads the entry from rs2 and completes it), and
    ''' records time_sync and str_synckey after each entry that did not throw.
    ''' </summary>
    Public Sub processExportQueue(objectTypes As Integer(), processEntry As Action)
        If Not externalSyncToProcessExists(CInt(rs1.Item("int_company"))) Then Exit Sub
        Dim sql As String = "select * from external_sync with (nolock) where time_completed is null and int_company = @int_company " &
            "and int_objecttype in (" & Join(objectTypes.Select(Function(t, n) "@t" & n).ToArray(), ",") & ") " &
            "and ( (isnull(int_attempts, 0) = 0) or " &
            "(isnull(int_attempts, 0) = 1 and datediff(second,time_executed, getdate()) > 600) or " &
            "(isnull(int_attempts, 0) = 2 and datediff(second,time_executed, getdate()) > 7200) or " &
            "(isnull(int_attempts, 0) = 3 and datediff(second,time_executed, getdate()) > 72000) ) " &
            "and (isnull(int_attempts, 0) = 0 or isnull(int_noretry, 0) = 0) order by int_company, id"
        query = New SqlCommand(sql, conn2)
        query.Parameters.AddWithValue("@int_company", rs1.Item("int_company"))
        For n As Integer = 0 To objectTypes.Length - 1 : query.Parameters.AddWithValue("@t" & n, objectTypes(n)) : Next
        rs2 = query.ExecuteReader()
        While rs2.Read()
            id = rs2.Item("id")
            int_attempts = rs2.Item("int_attempts")
            Try
                syncStatus = False
                query = New SqlCommand("update external_sync set time_executed = getdate(), int_attempts = isnull(int_attempts, 0) + 1 where id = @id", conn3)
                query.Parameters.AddWithValue("@id", id)
                query.ExecuteNonQuery()
                processEntry()
                query = New SqlCommand("update external_sync_config set time_sync = getdate(), str_synckey = @synckey where id = @id", conn3)
                query.Parameters.AddWithValue("@synckey", id)
                query.Parameters.AddWithValue("@id", rs1.Item("id"))
                query.ExecuteNonQuery()
            Catch ex As Exception
                log(ex.ToString())
            End Try
        End While
        rs2.Close()
    End Sub

End Module
