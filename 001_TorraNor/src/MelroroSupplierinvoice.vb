''' <summary>
''' The dispatcher's supplier-invoice handler. The fraud list (externalSyncImportFraudSupplier) is
''' reloaded by FraudSynker from the CSV list at str_parameter1 and the page at str_parameter2. The
''' autostore types (externalSyncImportSupplierinvoiceAutostore,
''' externalSyncImportContractAutostore) take the mails of the central mail service through
''' SupplierinvoiceMailClient. The other supplier-invoice resource types have no routine (see README).
''' </summary>
Module MelroroSupplierinvoice

    Public Sub syncHandlerSupplierinvoice(esc As JalraTor.external_sync_config)
        If esc Is Nothing Then Exit Sub
        Select Case esc.int_resourcetype
            Case externalSyncImportFraudSupplier
                Call New FraudSynker(esc.str_parameter1, esc.str_parameter2).Synk()
            Case externalSyncImportSupplierinvoiceAutostore, externalSyncImportContractAutostore
                importAutostoreMails(esc)
            Case Else
                Exit Sub
        End Select
        UpdateSyncTime(esc.id)
    End Sub

    ''' <summary>
    ''' Fetches the mails sent to the row's addresses (str_parameter1) and puts their PDF attachments,
    ''' also those inside ZIP files, in the autostore in-folder (str_parameter2), named with the prefix
    ''' str_parameter3. A mail that holds none is rejected to its sender.
    ''' </summary>
    Private Sub importAutostoreMails(esc As JalraTor.external_sync_config)
        Dim client As New AlvoRix.SupplierinvoiceMailClient(smtpserver, smtpserver_username, smtpserver_password, system_hash, esc.int_resourcetype, AddressOf log) With {
            .resourceTypeSupplierinvoice = (esc.int_resourcetype = externalSyncImportSupplierinvoiceAutostore),
            .resourceTypeContract = (esc.int_resourcetype = externalSyncImportContractAutostore)}
        Dim prefix As String = If(esc.str_parameter3, "")
        For Each mailId In client.GetAllMails(systemid, esc.str_parameter1)
            Dim raw As Byte() = client.GetRawMailData(mailId, TEMP_FOLDER)
            Dim message As New OpenPop.Mime.Message(raw)
            Dim files As Integer = 0
            For Each part In client.GetValidMessageParts(message)
                If part.FileName.ToLower.EndsWith(".zip") Then
                    files += client.ExtractValidInvoiceFilesFromArchive(part, TEMP_FOLDER, esc.str_parameter2, prefix)
                Else
                    IO.File.WriteAllBytes(esc.str_parameter2 & "/" & prefix & "mail-" & Now.ToString("yyyyMMddHmmss") & "-" & IO.Path.GetFileName(part.FileName), part.Body)
                    files += 1
                End If
            Next
            If files = 0 Then
                client.SendRejectionMails(message, client.FileDictionary(mailId), raw, adminEmail, system_name, adminEmailSystemManager)
                client.SetMailAsRejected(mailId)
            Else
                client.SetMailAsProcessed(mailId)
            End If
        Next
    End Sub

End Module
