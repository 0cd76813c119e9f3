' Routes one external sync configuration row, held in the shared reader rs1, to the Briljant
' import routine that matches its resource type. Most types hand off to a single import method.
' The export type instead works through queued external_sync entries for the row's company, and
' the discount type clears imported discounts. The connections conn2 and conn3, the command query,
' the reader rs2 and the fields id and int_attempts are module-level state, and this routine sets
' id and int_attempts before processEntryBriljant runs. rs1 must already be positioned on a config
' row before this is called.
Imports System.Data.SqlClient
Imports System.Data.Odbc
Imports System.Data.OleDb
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports System.Linq
Partial Module MelroroBriljant
    Public Sub syncHandlerBriljant()

        ' A resource type with no matching Case does nothing.
        Select Case rs1.Item("int_resourcetype")
            Case MelroroSyncProto.resourcetypes.BriljantReadbackId
                externalSyncImportBriljantReadbackId()
            Case MelroroSyncProto.resourcetypes.BriljantArticle
                externalSyncImportBriljantArticle()
            Case MelroroSyncProto.resourcetypes.BriljantCustomer
                externalSyncImportBriljantCustomer()
            Case MelroroSyncProto.resourcetypes.BriljantInvoice
                externalSyncImportBriljantInvoice()
            Case MelroroSyncProto.resourcetypes.BriljantInvoice_Remaining
                externalSyncImportBriljantInvoicePayment()
            Case MelroroSyncProto.resourcetypes.BriljantPrice
                externalSyncImportBriljantPrice()
            Case MelroroSyncProto.resourcetypes.BriljantPricelist
                externalSyncImportBriljantPricelist()
            Case MelroroSyncProto.resourcetypes.BriljantSupplierinvoice
                externalSyncImportBriljantSupplierinvoice()
            Case MelroroSyncProto.resourcetypes.BriljantSupplierinvoice_Remaining
                externalSyncImportBriljantSupplierinvoicePayment()
            Case MelroroSyncProto.resourcetypes.BriljantVoucher
                externalSyncImportBriljantVoucher()
            Case MelroroSyncProto.resourcetypes.BriljantExport
                ' The queue is only queried when externalSyncToProcessExists reports pending work
                ' for the company, which skips the larger query otherwise.
                If externalSyncToProcessExists(CInt(rs1.Item("int_company"))) Then
                    ' Object types 0 to 4 are joined as literals into the IN list, giving in
                    ' (0,1,2,3,4); only the company is passed as a parameter.
                    Dim objectTypes As New List(Of String) From {CStr(0), CStr(1), CStr(2), CStr(3), CStr(4)}
                    ' Retries back off by attempt count: a new entry runs at once, and one tried
                    ' once waits over 600 seconds. One tried twice waits over 7200 seconds, three
                    ' times over 72000, and an entry with four or more attempts is never picked
                    ' up. For example, an entry at attempt 1 executed 300 seconds ago is skipped
                    ' until 600 have passed. Entries flagged int_noretry run only on their first
                    ' attempt.
                    Dim sql As String = "select * from external_sync with (nolock) where time_completed is null and int_company = @int_company " &
                        "and int_objecttype in (" & Join(objectTypes.ToArray(), ",") & ") " &
                        "and ( " &
                        "(isnull(int_attempts, 0) = 0) or " &
                        "(isnull(int_attempts, 0) = 1 and datediff(second,time_executed, getdate()) > 600) or " &
                        "(isnull(int_attempts, 0) = 2 and datediff(second,time_executed, getdate()) > 7200) or " &
                        "(isnull(int_attempts, 0) = 3 and datediff(second,time_executed, getdate()) > 72000) " &
                        ") " &
                        "and (isnull(int_attempts, 0) = 0 or isnull(int_noretry, 0) = 0) " &
                        "order by int_company, id"
                    query = New SqlCommand(sql, conn2)
                    query.Parameters.AddWithValue("@int_company", rs1.Item("int_company"))
                    rs2 = query.ExecuteReader()
                    While rs2.Read()
                        id = rs2.Item("id")
                        int_attempts = rs2.Item("int_attempts")
                        Try
                            If sync_debug Then
                                log("Starting watchdog timer")
                            End If
                            syncStatus = False
                            Stopwatch.StartNew()
                            ' The attempt is recorded before processing, so an entry that throws
                            ' still counts and waits for the next backoff step. The update goes
                            ' through conn3 while rs2 is still open on conn2.
                            query = New SqlCommand("update external_sync set time_executed = getdate(), int_attempts = isnull(int_attempts, 0) + 1 where id = @id", conn3)
                            query.Parameters.AddWithValue("@id", id)
                            query.ExecuteNonQuery()
                            processEntryBriljant()
                            ' The config row is stamped only after processEntryBriljant returns
                            ' without throwing, and the entry id is stored as its sync key.
                            ' str_synckey therefore ends at the last entry that succeeded.
                            query = New SqlCommand("update external_sync_config set time_sync = getdate(), str_synckey = @synckey where id = @id", conn3)
                            query.Parameters.AddWithValue("@synckey", id)
                            query.Parameters.AddWithValue("@id", rs1.Item("id"))
                            query.ExecuteNonQuery()
                        Catch ex As Exception
                            log(ex.ToString())
                        End Try
                    End While
                    rs2.Close()
                End If
            Case MelroroSyncProto.resourcetypes.BriljantToMelroroArticle
                externalSyncImportBriljantMelroroArticle()
            Case MelroroSyncProto.resourcetypes.BriljantContact
                externalSyncImportBriljantContact()
            Case MelroroSyncProto.resourcetypes.BriljantSupplier
                externalSyncImportBriljantSuppliers()
            Case MelroroSyncProto.resourcetypes.BriljantProfitCentre
                externalSyncImportBriljantProfitCentres()
            Case MelroroSyncProto.resourcetypes.BriljantAccount
                externalSyncImportBriljantAccounts()
            Case MelroroSyncProto.resourcetypes.BriljantCurrency
                externalSyncImportBriljantCurrencys()
            Case MelroroSyncProto.resourcetypes.BriljantProject
                externalSyncImportBriljantProjects()
            Case MelroroSyncProto.resourcetypes.BriljantDiscount
                ' Discounts are only cleared when MelroroSyncHandler.int_status is 2, and rows
                ' with int_nodelete set are kept.
                If MelroroSyncHandler.int_status = 2 Then
                    Dim deleteCommand As New SqlCommand("delete from imported_discount where isnull(int_nodelete, 0) = 0 and int_company = @int_company", conn2)
                    deleteCommand.Parameters.AddWithValue("@int_company", rs1.Item("int_company"))
                    deleteCommand.ExecuteNonQuery()
                End If

        End Select

    End Sub
End Module
