''' <summary>
''' The dispatcher's supplier-invoice handler. Only the fraud list (externalSyncImportFraudSupplier)
''' has a routine in the code: FraudSynker reloads supplier_fraud_list from the page at
''' str_parameter2 (str_parameter1 is handed on as its first url). The other supplier-invoice
''' resource types have no routine (see README).
''' </summary>
Module MelroroSupplierinvoice

    Public Sub syncHandlerSupplierinvoice(esc As JalraTor.external_sync_config)
        If esc Is Nothing Then Exit Sub
        Select Case esc.int_resourcetype
            Case externalSyncImportFraudSupplier
                Call New FraudSynker(esc.str_parameter1, esc.str_parameter2).Synk()
                recordTimeSync()
        End Select
    End Sub

End Module
