Imports System.Data.SqlClient
Imports JalraTor.Models

' MelroroContext against the SQL Server stand-in (stubs/SqlServer/standin.sh starts it; STANDIN_DSN
' overrides where it listens).
Public Class StandInTests

    Private Shared ReadOnly Property Dsn As String
        Get
            Return If(Environment.GetEnvironmentVariable("STANDIN_DSN"), "Data Source=127.0.0.1,14330;Initial Catalog=melroro;User ID=sa;Password=standin")
        End Get
    End Property

    <Fact>
    Public Sub Context_reads_an_external_sync_config_row()
        Dim name = "standin-" & Guid.NewGuid().ToString("N")
        Dim id As Integer
        Using conn As New SqlConnection(Dsn)
            conn.Open()
            Dim cmd As New SqlCommand("insert into external_sync_config (int_company, int_resourcetype, int_status, str_name, str_parameter1) values (3, 189, 1, @name, @url); select scope_identity()", conn)
            cmd.Parameters.AddWithValue("@name", name)
            cmd.Parameters.AddWithValue("@url", "http://127.0.0.1/nav/")
            id = CInt(cmd.ExecuteScalar())
        End Using

        Using ctx As New MelroroContext(Dsn)
            Dim esc = (From o In ctx.external_sync_config Where o.id = id).FirstOrDefault()
            Assert.NotNull(esc)
            Assert.Equal(name, esc.str_name)
            Assert.Equal(189, esc.int_resourcetype)
            Assert.Equal("http://127.0.0.1/nav/", esc.str_parameter1)
        End Using
    End Sub

End Class
