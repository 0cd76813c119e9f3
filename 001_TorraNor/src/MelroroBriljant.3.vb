' Opens an OleDb connection to a copy of a file database kept in a "temp" folder beside it, so
' that a failed copy falls back to the last copy made. Open and close take the connection ByRef
' and replace or clear the caller's variable. Their errors are logged, not thrown.
Imports System.IO
Imports System.Text.RegularExpressions

Partial Module MelroroBriljant


    Sub OpenBriljantConnection(ByRef conn As OleDb.OleDbConnection, ByVal dsn As String)

        Try
            Dim m = Regex.Matches(dsn, "Data Source=([^;]*);", RegexOptions.IgnoreCase)
            ' Without a "Data Source=...;" ending in a semicolon, m(0) throws, the outer Catch
            ' only logs, and conn is left unchanged.
            Dim path As String = m(0).Groups(1).Value

            Dim dirPath As String = Left(path, InStrRev(path, "\"))
            Dim tempDir As String = dirPath & "temp\"

            ' For example, C:\db\x.mdb gives dirPath C:\db\ and copiedPath C:\db\temp\x.mdb.
            Dim copiedPath As String = tempDir & Mid(path, Len(dirPath) + 1)

            Dim copiedDsn As String = dsn.Replace(path, copiedPath)

            ' check if temp directory exists
            If Not Directory.Exists(tempDir) Then
                Directory.CreateDirectory(tempDir)
            End If

            ' copy to temp directory
            Try
                ' A locked or missing source is logged, and the older copy is opened instead.
                File.Copy(path, copiedPath, True)
            Catch ex As Exception
                log(String.Format("ERROR Briljant copy database, the last copy is read: {0}", ex.Message))
            End Try

            If conn Is Nothing Then
                conn = New OleDb.OleDbConnection(copiedDsn)
                conn.Open()
            Else
                ' A connection that is not open is replaced without being closed.
                If conn.State = ConnectionState.Open Then
                    conn.Close()
                    conn = Nothing
                End If
                conn = New OleDb.OleDbConnection(copiedDsn)
                conn.Open()
            End If

        Catch ex As Exception
            log(String.Format("ERROR Briljant open connection: {0} - {1}", ex.Message, ex.ToString))
        End Try
    End Sub

    Sub CloseBriljantConnection(ByRef conn As OleDb.OleDbConnection)

        Try

            conn.Close()
            conn = Nothing

        Catch ex As Exception
            log(String.Format("ERROR Briljant close connection: {0} - {1}", ex.Message, ex.ToString))
        End Try
    End Sub

    Public Sub HandleBriljantError(ByVal errorMessage As String)
        Throw New Exception("ERROR - Briljant: " & errorMessage)
    End Sub


End Module
