' Declares abstract bases for integration adapters. IntegrationAdapter holds a connection and
' command for subclasses, and its UpdateDb runs an update-then-insert write on that connection.
Imports System.Data.SqlClient
Imports MelroroCommon

Public MustInherit Class IntegrationAdapter
    Protected _status As Integer
    Protected _conn As SqlConnection
    Protected _command As SqlCommand

    Protected Sub SupplierInvoiceParameters(ByVal lopNr As String)


    End Sub

    Delegate Sub OnInsert()
    Delegate Sub OnUpdate()

    ''' <summary>
    ''' The update runs first, and the insert only when the update changed no rows. When
    ''' MelroroSyncHandler.int_status is 2, the update is skipped, rowsAffected stays 0 and the
    ''' insert always runs. onUpdate fires only after an update that changed rows, and onInsert only
    ''' after an insert that did. The connection is opened if closed and closed before returning.
    ''' </summary>
    Function UpdateDb(ByVal updateSql As String, ByVal insertSql As String, ByVal status As Integer, Optional ByVal onInsert As OnInsert = Nothing, Optional ByVal onUpdate As OnUpdate = Nothing) As Integer
        Dim rowsAffected As Integer = 0

        If _conn.State = ConnectionState.Closed Then
            _conn.Open()
        End If

        If MelroroSyncHandler.int_status <> 2 Then
            _command = New SqlCommand(updateSql, _conn)
            rowsAffected = _command.ExecuteNonQuery
        End If

        If onUpdate IsNot Nothing And rowsAffected > 0 Then
            onUpdate.Invoke()
        End If

        If rowsAffected = 0 Then
            _command = New SqlCommand(insertSql, _conn)
            rowsAffected = _command.ExecuteNonQuery
            If onInsert IsNot Nothing And rowsAffected > 0 Then
                onInsert.Invoke()
            End If
        End If
        _conn.Close()

        Return rowsAffected
    End Function

End Class

Public MustInherit Class ArticleBase

End Class
