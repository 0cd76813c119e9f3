Imports AlvoRix.Ftp.Models

Public Class FtpConfigurationTests

    ''' <summary>
    ''' Builds a one-row reader shaped like a sync row. Columns str_parameter1 to str_parameter10
    ''' hold, in order: folder, local folder, host, user, password, predicate, two blanks, the move
    ''' flag and the post-process path.
    ''' </summary>
    Private Shared Function Row(host As String, folder As String, moveAfter As String, Optional localFolder As String = "/tmp/in") As IDataReader
        Dim table As New DataTable()
        For i = 1 To 10
            table.Columns.Add($"str_parameter{i}", GetType(String))
        Next
        table.Rows.Add(folder, localFolder, host, "user", "pwd", "*.xml", "", "", moveAfter, "done")
        Dim reader = table.CreateDataReader()
        ' The reader is moved onto its only row before it is returned, so the configuration
        ' constructors read the current row without calling Read themselves.
        reader.Read()
        Return reader
    End Function

    <Fact>
    Public Sub Import_configuration_is_read_from_the_sync_row_and_needs_an_ftp_host()
        Dim config As New ImportConfiguration(Row("ftp://127.0.0.1", "out", "1"))

        Assert.Equal("ftp://127.0.0.1/out", config.FromUrl)
        Assert.Equal("*.xml", config.Predicate)
        Assert.Equal(RemoteFilePostProcessAction.Move, config.RemotePostProcessAction)
        Assert.Equal("done", config.RemoteFilePostProcessPath)
        Assert.True(config.Validate().Valid)

        Dim plain As New ImportConfiguration(Row("127.0.0.1", "out", "0"))
        Assert.Equal(RemoteFilePostProcessAction.Delete, plain.RemotePostProcessAction)
        Dim result = plain.Validate()
        Assert.False(result.Valid)
        Assert.Contains("ftp://", result.Message)
    End Sub

    <Fact>
    Public Sub Export_to_no_folder_goes_to_the_host_itself()
        Dim config As New ExportConfiguration(Row("ftp://127.0.0.1", "/tmp/out", "1", "in"))
        Assert.Equal("ftp://127.0.0.1/in", config.ToUrl)
        Assert.Equal(RemoteFilePostProcessAction.Move, config.LocalPostProcessAction)
        Assert.Equal("ftp://127.0.0.1", New ExportConfiguration(Row("ftp://127.0.0.1", "/tmp/out", "", "")).ToUrl)
    End Sub

End Class
