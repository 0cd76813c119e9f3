Imports System.Data.SqlClient

''' <summary>
''' The SQL Server stand-in of the database tests (stubs/SqlServer/standin.sh starts it; STANDIN_DSN
''' overrides where it listens). 001's and 014's tests compile this file too.
''' </summary>
Public Module StandIn

    Public ReadOnly Property Dsn As String
        Get
            Return If(Environment.GetEnvironmentVariable("STANDIN_DSN"), "Data Source=127.0.0.1,14330;Initial Catalog=melroro;User ID=sa;Password=standin")
        End Get
    End Property

    ''' <summary>Runs sql on a connection of its own, values as @p0, @p1, ..., and returns the first column of the first row.</summary>
    Public Function Execute(sql As String, ParamArray values As Object()) As Object
        Using conn As New SqlConnection(Dsn)
            conn.Open()
            Dim cmd As New SqlCommand(sql, conn)
            For i = 0 To values.Length - 1
                cmd.Parameters.AddWithValue("@p" & i, values(i))
            Next
            Return cmd.ExecuteScalar()
        End Using
    End Function

End Module
