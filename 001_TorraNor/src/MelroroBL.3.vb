Imports JalraTor
Imports JalraTor.EntityFramework

Partial Module MelroroBL

    ''' <summary>
    ''' Makes sure conn is open on dsn. A new connection is created only when conn is Nothing or dsn
    ''' differs from lastbldsn, the module-level record of the last string opened here.
    ''' </summary>
    Public Sub openblconnection(ByRef conn As OleDb.OleDbConnection, ByVal dsn As String)
        If conn Is Nothing Then
            conn = New OleDb.OleDbConnection(dsn)
            conn.Open()
            lastbldsn = dsn
        Else
            ' This compares against the shared lastbldsn rather than conn's own connection string,
            ' so it reflects whichever call last opened a connection.
            If lastbldsn = dsn Then
                If conn.State <> ConnectionState.Open Then
                    conn.Open()
                End If
            Else
                ' Close the old connection before replacing it.
                If conn.State = ConnectionState.Open Then conn.Close()
                conn = New OleDb.OleDbConnection(dsn)
                conn.Open()
                lastbldsn = dsn
            End If
        End If
    End Sub

    ''' <summary>
    ''' Errors, including a Nothing connection, are swallowed.
    ''' </summary>
    Public Sub closeblconnection(ByRef conn As OleDb.OleDbConnection)
        Try
            conn.Close()
        Catch ex As Exception

        End Try
    End Sub
End Module
