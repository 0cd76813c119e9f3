''' <summary>
''' Runs one FTP sync job, choosing the direction from the int_resourcetype field of rs1, so rs1
''' must hold the current record before syncHandlerFtp is called. Type 173 builds an
''' ImportConfiguration from rs1, validates it, sends any failure message to HandleSynkException,
''' then runs an Importer with log as its callback. Type 174 does the same with ExportConfiguration
''' and Exporter. Any other type does nothing. Each call also sets conn to a new SqlConnection built
''' from dsn.
''' </summary>
Public Module MelroroFtp

    Public Sub syncHandlerFtp(syncConfig As JalraTor.external_sync_config)

        conn = New SqlClient.SqlConnection(dsn)

        Select Case rs1("int_resourcetype")

            '******************************************************     
            'Importer Synk
            '******************************************************

            Case 173

                Dim config As New AlvoRix.Ftp.Models.ImportConfiguration(rs1)
                Dim ftpConfigurationValidationResult = config.Validate()

                If Not ftpConfigurationValidationResult.Valid Then
                    HandleSynkException(syncConfig, ftpConfigurationValidationResult.Message)
                End If

                Dim importer As New AlvoRix.Ftp.Actions.Importer(config, AddressOf log)
                importer.Import()

                Exit Sub

                '******************************************************     
                'Exporter Synk
                '******************************************************

            Case 174

                Dim config As New AlvoRix.Ftp.Models.ExportConfiguration(rs1)
                Dim ftpConfigurationValidationResult = config.Validate()

                If Not ftpConfigurationValidationResult.Valid Then
                    HandleSynkException(syncConfig, ftpConfigurationValidationResult.Message)
                End If

                Dim exporter As New AlvoRix.Ftp.Actions.Exporter(config, AddressOf log)
                exporter.Export()

                Exit Sub

        End Select

    End Sub

End Module
