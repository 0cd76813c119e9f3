Partial Module MelroroVisma

    ''' <summary>
    ''' The dispatcher's Visma Administration handler: for the export queue (externalSyncExportVisma)
    ''' it opens the company through the ADK (str_parameter1 the ADK folder, str_parameter2 the company
    ''' folder, str_parameter4/5 the login) and sends the company's customers, projects, invoices,
    ''' supplier invoices, suppliers and accruals through processEntryVisma.
    ''' </summary>
    Public Sub syncHandlerVisma()
        If rs1.Item("int_resourcetype") <> externalSyncExportVisma Then Exit Sub
        If Not externalSyncToProcessExists(CInt(rs1.Item("int_company"))) Then Exit Sub
        If Not openVismaPath(rs1.Item("str_parameter1"), rs1.Item("str_parameter2"), rs1.Item("str_parameter4"), rs1.Item("str_parameter5")) Then
            Throw New Exception("ERROR - Visma: the company " & rs1.Item("str_parameter2") & " could not be opened")
        End If
        processExportQueue({0, 1, 2, 3, 4, 6}, AddressOf processEntryVisma)
    End Sub

End Module
