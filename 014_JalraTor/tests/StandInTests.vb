Imports JalraTor.Models

' MelroroContext against the SQL Server stand-in (stubs/SqlServer/standin.sh starts it; STANDIN_DSN
' overrides where it listens).
Public Class StandInTests

    <Fact>
    Public Sub Context_reads_an_external_sync_config_row()
        ' A GUID in the name gives each run its own row, so leftover or concurrent rows cannot
        ' satisfy the assertions.
        Dim name = "standin-" & Guid.NewGuid().ToString("N")
        ' scope_identity returns a numeric value, so CInt converts it to the Integer id that the
        ' query compares against.
        Dim id = CInt(Execute("insert into external_sync_config (int_company, int_resourcetype, int_status, str_name, str_parameter1) values (3, 189, 1, @p0, @p1); select scope_identity()",
                              name, "http://127.0.0.1/nav/"))

        Using ctx As New MelroroContext(Dsn)
            ' FirstOrDefault yields Nothing when no row has that id, and the NotNull check reports
            ' that case.
            Dim esc = (From o In ctx.external_sync_config Where o.id = id).FirstOrDefault()
            Assert.NotNull(esc)
            Assert.Equal(name, esc.str_name)
            Assert.Equal(189, esc.int_resourcetype)
            Assert.Equal("http://127.0.0.1/nav/", esc.str_parameter1)
        End Using
    End Sub

End Class
