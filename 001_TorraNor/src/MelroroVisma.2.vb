' Pushes one queued sync entry into the accounting system through the ADK wrapper and records the
' outcome in SQL Server. processEntryVisma reads the current queue row from the module-level rs2,
' with the integration settings in rs1. It branches on int_objecttype to build a customer,
' project, sales invoice, supplier invoice, supplier or accrual record in an ADK data structure,
' then adds or updates it according to int_task. Field values come from the tagged text in
' str_data via nodeContent, and each setAdkField result is appended to an audit string that is
' stored with the entry on success or failure. ADK-assigned numbers are then written back to
' external_sync, preinvoice or supplierinvoice over conn3, and syncStatus is set.
Imports System.Data.SqlClient
Imports JalraTor.Models
Imports ADK = AdkNetWrapper

Partial Module MelroroVisma

    ''' <summary>
    ''' Handles the single entry held in rs2 and takes no parameters; everything flows through
    ''' module-level state such as rs1, rs2, pData, rData, conn3, query and id. Exceptions raised in
    ''' the body are caught at the end, logged and stored on the entry and the linked source row
    ''' instead of leaving the method.
    ''' </summary>
    Sub processEntryVisma()
        ' Audit trail built from the text each setAdkField call returns, plus line breaks between
        ' rows and a row-count line; it is saved to str_debugdata whether processing completes or
        ' fails.
        Dim strAudit As String = ""
        Dim rReturn As ADK.Api.ADKERROR
        Dim strSupplierNr As String
        Dim intDocumentNr As Integer
        ' Tracks whether the module-level pData holds a structure created in this call, so that
        ' either the cleanup after the Select or the Catch block deletes it, and not both. The
        ' accrual case never sets it because it creates and frees its own local structures.
        Dim blnDataCreated As Boolean = False
        Try
            Using context = New MelroroContext(dsn)
                Dim configId As Integer = rs1.Item("id")
                Dim config = context.external_sync_config.FirstOrDefault(Function(o) o.id = configId)
            End Using
            If sync_debug Then log("Entering processEntryVisma")
            Dim dicAdkErrors As New Dictionary(Of String, ADK.Api.ADKERROR)
            dicAdkErrors.Add("accrual", Nothing)
            ' The object type selects the record kind, as the debug logs name them: 0 customer, 1
            ' project, 2 sales invoice, 3 supplier invoice, 4 supplier, 6 accrual. Any other value
            ' skips the ADK work and goes straight to the write-back and completion steps.
            ' int_task is 0 for insert and 1 for update.
            Select Case rs2.Item("int_objecttype")
                Case 0
                    If sync_debug Then log("Entry type is CUSTOMER")
                    If sync_debug Then log("Creating pData")
                    pData = ADK.Api.AdkCreateData(0)
                    blnDataCreated = True
                    ' For an update the existing customer is located first: sort order 0 is
                    ' selected, key field 0 is set to str_updateid and AdkFind loads the record
                    ' into pData, so the setters below overwrite that record instead of filling a
                    ' blank one.
                    If rs2.Item("int_task") = 1 Then
                        If sync_debug Then log("Entry action is UPDATE")
                        rReturn = ADK.Api.AdkSetSortOrder(pData, CType(0, ADK.Api.ADK_SORT_ORDER))
                        ' Each nonzero lRc is handed to handleAdkError with text type 0 and an
                        ' empty context message; every checked ADK call in this method follows the
                        ' same pattern.
                        If rReturn.lRc <> 0 Then handleAdkError(rReturn, CType(0, ADK.Api.ADK_ERROR_TEXT_TYPE), "")
                        rReturn = ADK.Api.AdkSetStr(pData, 0, rs2.Item("str_updateid"))
                        If rReturn.lRc <> 0 Then handleAdkError(rReturn, CType(0, ADK.Api.ADK_ERROR_TEXT_TYPE), "")
                        If sync_debug Then log("Running AdkFind")
                        rReturn = ADK.Api.AdkFind(pData)
                        If rReturn.lRc <> 0 Then handleAdkError(rReturn, CType(0, ADK.Api.ADK_ERROR_TEXT_TYPE), "")
                    ElseIf rs2.Item("int_task") = 0 Then
                        If sync_debug Then log("Entry action is INSERT")
                    End If
                    If sync_debug Then log("Setting fields")
                    ' Each customer field is written only when its node has content: the first
                    ' lookup uses "" as default to test for content, the second fetches the value
                    ' with Chr(0) as default. On update, fields whose nodes are absent keep the
                    ' values AdkFind loaded.
                    If nodeContent(rs2.Item("str_data"), "str_no", "") <> "" Then strAudit &= setAdkField(pData, 0, 0, nodeContent(rs2.Item("str_data"), "str_no", Chr(0)))
                    If nodeContent(rs2.Item("str_data"), "str_assigner", "") <> "" Then strAudit &= setAdkField(pData, 0, 1, nodeContent(rs2.Item("str_data"), "str_assigner", Chr(0)))
                    If nodeContent(rs2.Item("str_data"), "str_invoice_name", "") <> "" Then strAudit &= setAdkField(pData, 0, 22, nodeContent(rs2.Item("str_data"), "str_invoice_name", Chr(0)))
                    If nodeContent(rs2.Item("str_data"), "str_invoice_address1", "") <> "" Then strAudit &= setAdkField(pData, 0, 3, nodeContent(rs2.Item("str_data"), "str_invoice_address1", Chr(0)))
                    If nodeContent(rs2.Item("str_data"), "str_invoice_address2", "") <> "" Then strAudit &= setAdkField(pData, 0, 4, nodeContent(rs2.Item("str_data"), "str_invoice_address2", Chr(0)))
                    If nodeContent(rs2.Item("str_data"), "str_invoice_postcode", "") <> "" Then strAudit &= setAdkField(pData, 0, 6, nodeContent(rs2.Item("str_data"), "str_invoice_postcode", Chr(0)))
                    If nodeContent(rs2.Item("str_data"), "str_invoice_city", "") <> "" Then strAudit &= setAdkField(pData, 0, 7, nodeContent(rs2.Item("str_data"), "str_invoice_city", Chr(0)))
                    If nodeContent(rs2.Item("str_data"), "str_invoice_email", "") <> "" Then strAudit &= setAdkField(pData, 0, 62, nodeContent(rs2.Item("str_data"), "str_invoice_email", Chr(0)))
                    If nodeContent(rs2.Item("str_data"), "str_invoice_phone", "") <> "" Then strAudit &= setAdkField(pData, 0, 9, nodeContent(rs2.Item("str_data"), "str_invoice_phone", Chr(0)))
                    If nodeContent(rs2.Item("str_data"), "str_invoice_mobile", "") <> "" Then strAudit &= setAdkField(pData, 0, 88, nodeContent(rs2.Item("str_data"), "str_invoice_mobile", Chr(0)))
                    If nodeContent(rs2.Item("str_data"), "str_pricelist", "") <> "" Then strAudit &= setAdkField(pData, 0, 43, nodeContent(rs2.Item("str_data"), "str_pricelist", Chr(0)))
                    If nodeContent(rs2.Item("str_data"), "str_corporateno", "") <> "" Then strAudit &= setAdkField(pData, 0, 25, nodeContent(rs2.Item("str_data"), "str_corporateno", Chr(0)))
                    ' Commits with AdkAdd for task 0 or AdkUpdate for task 1; for any other task
                    ' value neither runs, and the check below sees whatever rReturn held from
                    ' earlier calls.
                    Select Case rs2.Item("int_task")
                        Case 0 : rReturn = ADK.Api.AdkAdd(pData)
                        Case 1 : rReturn = ADK.Api.AdkUpdate(pData)
                    End Select
                    If rReturn.lRc <> 0 Then handleAdkError(rReturn, CType(0, ADK.Api.ADK_ERROR_TEXT_TYPE), "")
                    Dim strCL As String = ""
                    ' Field 0, the same field used as the search key on update, is read back as a
                    ' string after the commit and stored in external_sync.int_writebackid for this
                    ' entry, linking the queue row to the customer key held in the ADK.
                    strCL = getAdkValue(pData, 0, False, False)
                    query = New SqlCommand("update external_sync set int_writebackid = @writebackid where id = @id", conn3)
                    query.Parameters.AddWithValue("@writebackid", strCL)
                    query.Parameters.AddWithValue("@id", rs2.Item("id"))
                    query.ExecuteNonQuery()
                Case 1
                    If sync_debug Then log("Entry type is PROJECT")
                    ' Project record; on update it is found the same way as a customer, but with
                    ' sort order 23 and str_updateid as the key.
                    pData = ADK.Api.AdkCreateData(10)
                    blnDataCreated = True
                    If rs2.Item("int_task") = 1 Then
                        If sync_debug Then log("Entry action is UPDATE")
                        rReturn = ADK.Api.AdkSetSortOrder(pData, CType(23, ADK.Api.ADK_SORT_ORDER))
                        If rReturn.lRc <> 0 Then handleAdkError(rReturn, CType(0, ADK.Api.ADK_ERROR_TEXT_TYPE), "")
                        rReturn = ADK.Api.AdkSetStr(pData, 0, rs2.Item("str_updateid"))
                        If rReturn.lRc <> 0 Then handleAdkError(rReturn, CType(0, ADK.Api.ADK_ERROR_TEXT_TYPE), "")
                        If sync_debug Then log("Running AdkFind")
                        rReturn = ADK.Api.AdkFind(pData)
                        If rReturn.lRc <> 0 Then handleAdkError(rReturn, CType(0, ADK.Api.ADK_ERROR_TEXT_TYPE), "")
                    End If
                    If sync_debug Then log("Setting fields")
                    ' Field 20 is set to 0 first, and on update the record is saved with that
                    ' value before any other field changes; field 20 is written again further down
                    ' with tmpStatus, so an update writes the record twice.
                    strAudit &= setAdkField(pData, 10, 20, 0)
                    If rs2.Item("int_task") = 1 Then rReturn = ADK.Api.AdkUpdate(pData)
                    If rReturn.lRc <> 0 Then handleAdkError(rReturn, CType(0, ADK.Api.ADK_ERROR_TEXT_TYPE), "")
                    Dim tmpStatus As Integer = 0
                    ' tmpStatus becomes 1 only when int_status is exactly "4"; in that case field
                    ' 4 also receives the current time, and the same tmpStatus value goes into
                    ' field 20 later.
                    If nodeContent(rs2.Item("str_data"), "int_status", Chr(0)) = "4" Then
                        tmpStatus = 1
                    End If
                    If tmpStatus = 1 Then strAudit &= setAdkField(pData, 10, 4, Now)
                    Dim tmpTimeEnd As String = nodeContent(rs2.Item("str_data"), "time_end", "")
                    ' Without time_end, the end date becomes the first four characters of
                    ' time_start, or of the current time when time_start is missing, followed by
                    ' "-12-31", which is the last day of that year when the value starts with a
                    ' four-digit year.
                    If tmpTimeEnd = "" Then tmpTimeEnd = Left(nodeContent(rs2.Item("str_data"), "time_start", Now), 4) & "-12-31"
                    strAudit &= setAdkField(pData, 10, 3, tmpTimeEnd)
                    ' The project number is also kept with "" as default so the insert branch can
                    ' reject an empty one; the Chr(0)-default copy is what field 0 receives.
                    Dim tmpJobNumber As Object = nodeContent(rs2.Item("str_data"), "str_project", "")
                    strAudit &= setAdkField(pData, 10, 0, nodeContent(rs2.Item("str_data"), "str_project", Chr(0)))
                    strAudit &= setAdkField(pData, 10, 1, nodeContent(rs2.Item("str_data"), "str_workingsite", Chr(0)))
                    strAudit &= setAdkField(pData, 10, 7, nodeContent(rs2.Item("str_data"), "str_assigner", Chr(0)))
                    strAudit &= setAdkField(pData, 10, 10, nodeContent(rs2.Item("str_data"), "str_invoice_name", Chr(0)))
                    strAudit &= setAdkField(pData, 10, 5, nodeContent(rs2.Item("str_data"), "str_jobtype", Chr(0)))
                    strAudit &= setAdkField(pData, 10, 2, nodeContent(rs2.Item("str_data"), "time_start", Chr(0)))
                    strAudit &= setAdkField(pData, 10, 15, nodeContent(rs2.Item("str_data"), "str_comment", Chr(0)))
                    ' Falls back to rs1's str_trashcustomerno only when nodeContent returns an
                    ' empty string; a Chr(0) result (the default) or an empty fallback leaves
                    ' field 6 unset.
                    Dim txtCustNum As String = nodeContent(rs2.Item("str_data"), "str_no", Chr(0))
                    If txtCustNum = "" Then txtCustNum = rs1.Item("str_trashcustomerno")
                    If txtCustNum <> Chr(0) And txtCustNum <> "" Then strAudit &= setAdkField(pData, 10, 6, txtCustNum)
                    strAudit &= setAdkField(pData, 10, 20, tmpStatus)
                    Select Case rs2.Item("int_task")
                        Case 0
                            ' A new project must carry a project number; the exception skips
                            ' AdkAdd and is caught by the outer handler, which stores its message
                            ' on the entry.
                            If tmpJobNumber = "" Then
                                Throw New Exception("Projekt måsta ha ett projectnummer innan man kan exportera det")
                            End If
                            rReturn = ADK.Api.AdkAdd(pData)
                        Case 1 : rReturn = ADK.Api.AdkUpdate(pData)
                    End Select
                    If rReturn.lRc <> 0 Then handleAdkError(rReturn, CType(0, ADK.Api.ADK_ERROR_TEXT_TYPE), "")
                Case 2
                    If sync_debug Then log("Entry type is INVOICE")
                    If sync_debug Then log("Setting fields")
                    ' Sales invoice; it has no find step and is always committed with AdkAdd,
                    ' whatever int_task says.
                    pData = ADK.Api.AdkCreateData(6)
                    blnDataCreated = True
                    Dim txtCustNum As String
                    ' Payment condition written to field 46 when str_paycond is missing or empty.
                    Dim vrdDefaultPaycond = "30"
                    strAudit &= setAdkField(pData, 6, 15, nodeContent(rs2.Item("str_data"), "str_assigner", Chr(0)))
                    strAudit &= setAdkField(pData, 6, 16, nodeContent(rs2.Item("str_data"), "str_invoice_address1", Chr(0)))
                    strAudit &= setAdkField(pData, 6, 17, nodeContent(rs2.Item("str_data"), "str_invoice_address2", Chr(0)))
                    strAudit &= setAdkField(pData, 6, 18, nodeContent(rs2.Item("str_data"), "str_invoice_postcode", Chr(0)))
                    strAudit &= setAdkField(pData, 6, 19, nodeContent(rs2.Item("str_data"), "str_invoice_city", Chr(0)))
                    strAudit &= setAdkField(pData, 6, 27, nodeContent(rs2.Item("str_data"), "str_invoice_name", Chr(0)))
                    strAudit &= setAdkField(pData, 6, 28, nodeContent(rs2.Item("str_data"), "str_invoicemarking", Chr(0)))
                    strAudit &= setAdkField(pData, 6, 30, nodeContent(rs2.Item("str_data"), "str_manager", Chr(0)))
                    strAudit &= setAdkField(pData, 6, 119, nodeContent(rs2.Item("str_data"), "int_buildservice", Chr(0)))
                    If nodeContent(rs2.Item("str_data"), "time_date", "") <> "" Then strAudit &= setAdkField(pData, 6, 8, nodeContent(rs2.Item("str_data"), "time_date", Chr(0)))
                    If nodeContent(rs2.Item("str_data"), "str_electronic_reference", "") <> "" Then strAudit &= setAdkField(pData, 6, 142, nodeContent(rs2.Item("str_data"), "str_electronic_reference", Chr(0)))
                    If nodeContent(rs2.Item("str_data"), "str_paycond", "") = "" Then
                        strAudit &= setAdkField(pData, 6, 46, vrdDefaultPaycond)
                    Else
                        strAudit &= setAdkField(pData, 6, 46, nodeContent(rs2.Item("str_data"), "str_paycond", Chr(0)))
                    End If
                    ' Profit centre and project are written only when present; the price list goes
                    ' to field 43 only when str_discount_agreement is empty or missing.
                    Dim tmpObjectvalue = nodeContent(rs2.Item("str_data"), "str_profitcentre", "")
                    If tmpObjectvalue <> "" Then strAudit &= setAdkField(pData, 6, 64, tmpObjectvalue)
                    tmpObjectvalue = nodeContent(rs2.Item("str_data"), "str_project", "")
                    If tmpObjectvalue <> "" Then strAudit &= setAdkField(pData, 6, 63, tmpObjectvalue)
                    If nodeContent(rs2.Item("str_data"), "str_discount_agreement", "") = "" Then strAudit &= setAdkField(pData, 6, 43, nodeContent(rs2.Item("str_data"), "str_pricelist", Chr(0)))
                    ' Here the default is "", so both a missing and an empty str_no fall back to
                    ' rs1's str_trashcustomerno, and field 14 is always written.
                    txtCustNum = nodeContent(rs2.Item("str_data"), "str_no", "")
                    If txtCustNum = "" Then txtCustNum = rs1.Item("str_trashcustomerno")
                    strAudit &= setAdkField(pData, 6, 14, txtCustNum)
                    ' The row count is the number of literal "<row>" occurrences in str_data, and
                    ' AdkCreateDataRow(7, n) allocates that many row structures. The index intDI
                    ' serves both the ADK row and the row[intDI] path, so payload rows map to ADK
                    ' rows in order. With no rows the loop is skipped and field 104 is set to 0.
                    Dim vrdRows = occurrences(rs2.Item("str_data"), "<row>")
                    If sync_debug Then log("Creating rRowData")
                    Dim rRowData = ADK.Api.AdkCreateDataRow(7, vrdRows)
                    strAudit += vbCrLf
                    If sync_debug Then log("Running AdkGetDataRow")
                    For intDI = 0 To vrdRows - 1
                        Dim DataRow = ADK.Api.AdkGetDataRow(rRowData, intDI)
                        Dim typeOfRow As String
                        ' Row type goes to field 19 only when the node exists.
                        typeOfRow = nodeContent(rs2.Item("str_data"), "row[" & intDI & "]/str_type_of_row", Chr(0))
                        If typeOfRow <> Chr(0) Then strAudit &= setAdkField(DataRow, 7, 19, typeOfRow)
                        Dim txtArticleID
                        txtArticleID = nodeContent(rs2.Item("str_data"), "row[" & intDI & "]/str_imported_articleno", Chr(0))
                        ' The row name goes to field 14 when there is no imported article number
                        ' or when a force_text node is present, so text rows and forced-text rows
                        ' get their description.
                        If txtArticleID = Chr(0) Or nodeContent(rs2.Item("str_data"), "row[" & intDI & "]/force_text", Chr(0)) <> Chr(0) Then
                            strAudit &= setAdkField(DataRow, 7, 14, nodeContent(rs2.Item("str_data"), "row[" & intDI & "]/str_name", Chr(0)))
                        End If
                        ' Rows of type "T" end here with only type and name; other rows also get
                        ' article, quantity (written to both fields 2 and 3), an optional unit,
                        ' price and discount.
                        If typeOfRow <> "T" Then
                            strAudit &= setAdkField(DataRow, 7, 0, txtArticleID)
                            strAudit &= setAdkField(DataRow, 7, 2, nodeContent(rs2.Item("str_data"), "row[" & intDI & "]/dec_quantity", Chr(0)))
                            strAudit &= setAdkField(DataRow, 7, 3, nodeContent(rs2.Item("str_data"), "row[" & intDI & "]/dec_quantity", Chr(0)))
                            ' The unit is written only when the article number is missing or
                            ' empty, or when force_text is present.
                            If nodeContent(rs2.Item("str_data"), "row[" & intDI & "]/str_unit", Chr(0)) <> "" And (txtArticleID = Chr(0) Or txtArticleID = "" Or nodeContent(rs2.Item("str_data"), "row[" & intDI & "]/force_text", Chr(0)) <> Chr(0)) Then
                                strAudit &= setAdkField(DataRow, 7, 15, nodeContent(rs2.Item("str_data"), "row[" & intDI & "]/str_unit", Chr(0)))
                            End If
                            ' The price is parsed with Decimal.Parse and rejected outside -999999
                            ' to 9999999 before the ADK sees it: 10000000 throws, while 9999999
                            ' passes. A non-numeric price makes Decimal.Parse throw, and the outer
                            ' handler records that failure the same way.
                            If nodeContent(rs2.Item("str_data"), "row[" & intDI & "]/dec_price", Chr(0)) <> Chr(0) Then
                                Dim decPrice As Decimal = Decimal.Parse(nodeContent(rs2.Item("str_data"), "row[" & intDI & "]/dec_price", Chr(0)))
                                If decPrice < -999999 Or decPrice > 9999999 Then
                                    Throw New Exception("ADK: Price per unit can not be less then -999999 or more then 9999999")
                                End If
                            End If
                            strAudit &= setAdkField(DataRow, 7, 5, nodeContent(rs2.Item("str_data"), "row[" & intDI & "]/dec_price", Chr(0)))
                            strAudit &= setAdkField(DataRow, 7, 7, nodeContent(rs2.Item("str_data"), "row[" & intDI & "]/dec_discount", Chr(0)))
                        End If
                        strAudit += vbCrLf
                    Next
                    ' The row count goes into head field 104 and the row block into field 103
                    ' before AdkAdd; the audit gets a matching count line.
                    strAudit &= "OOI_HEAD_NROWS=" & vrdRows & vbCrLf
                    rReturn = ADK.Api.AdkSetDouble(pData, 104, CDbl(vrdRows))
                    If rReturn.lRc <> 0 Then handleAdkError(rReturn, CType(0, ADK.Api.ADK_ERROR_TEXT_TYPE), "")
                    If sync_debug Then log("Running SetData")
                    rReturn = ADK.Api.AdkSetData(pData, 103, rRowData)
                    If rReturn.lRc <> 0 Then handleAdkError(rReturn, CType(0, ADK.Api.ADK_ERROR_TEXT_TYPE), "")
                    If sync_debug Then log("Running AdkAdd")
                    rReturn = ADK.Api.AdkAdd(pData)
                    If rReturn.lRc <> 0 Then handleAdkError(rReturn, CType(0, ADK.Api.ADK_ERROR_TEXT_TYPE), "")
                Case 3
                    If sync_debug Then log("Entry type is SUPPLIERINVOICE")
                    ' Supplier invoice; vismaVariant is true when rs1's str_parameter3 is "1" and
                    ' limits which invoices get committed in the add/update blocks below.
                    pData = ADK.Api.AdkCreateData(8)
                    blnDataCreated = True
                    Dim vismaVariant = rs1.Item("str_parameter3") = "1"
                    ' On update the invoice is found with sort order 14 and str_updateid as a
                    ' numeric key. Its existing rows are then deleted from the highest index down,
                    ' so the rows written later replace them. With 3 rows, indices 3, 2 and 1 are
                    ' passed in that order.
                    If rs2.Item("int_task") = 1 Then
                        If sync_debug Then log("Entry action is UPDATE")
                        rReturn = ADK.Api.AdkSetSortOrder(pData, CType(14, ADK.Api.ADK_SORT_ORDER))
                        If rReturn.lRc <> 0 Then handleAdkError(rReturn, CType(0, ADK.Api.ADK_ERROR_TEXT_TYPE), "")
                        rReturn = ADK.Api.AdkSetDouble(pData, 0, rs2.Item("str_updateid"))
                        If rReturn.lRc <> 0 Then handleAdkError(rReturn, CType(0, ADK.Api.ADK_ERROR_TEXT_TYPE), "")
                        If sync_debug Then log("Running AdkFind")
                        rReturn = ADK.Api.AdkFind(pData)
                        If rReturn.lRc <> 0 Then handleAdkError(rReturn, CType(0, ADK.Api.ADK_ERROR_TEXT_TYPE), "")
                        Dim intRows As Integer = 0
                        rReturn = ADK.Api.AdkGetDouble(pData, 37, intRows)
                        If rReturn.lRc <> 0 Then handleAdkError(rReturn, CType(0, ADK.Api.ADK_ERROR_TEXT_TYPE), "")
                        Do While intRows > 0
                            rReturn = ADK.Api.AdkDeleteRow(pData, intRows)
                            intRows -= 1
                        Loop
                    End If
                    If sync_debug Then log("Setting fields")
                    ' A non-empty credit number sets field 39 to 1 and stores the number in field
                    ' 38.
                    If nodeContent(rs2.Item("str_data"), "str_credit_number", "") <> "" Then
                        strAudit &= setAdkField(pData, 8, 39, 1)
                        strAudit &= setAdkField(pData, 8, 38, nodeContent(rs2.Item("str_data"), "str_credit_number", Chr(0)))
                    End If
                    Dim certifiersInfo As New List(Of Dictionary(Of Integer, String))
                    Dim hasAccruals As Boolean = False
                    ' Status "4" only sets field 20 to 1, with no other header, row or
                    ' certification fields; the commit below still runs, unless vismaVariant is
                    ' set.
                    If nodeContent(rs2.Item("str_data"), "int_status", Chr(0)) = "4" Then
                        strAudit &= setAdkField(pData, 8, 20, 1)
                    Else
                        If rs2.Item("int_task") = 0 Then
                            strAudit &= setAdkField(pData, 8, 12, nodeContent(rs2.Item("str_data"), "str_type_of_invoice", Chr(0)))
                        End If
                        ' On update the found invoice is first cleared and saved with AdkUpdate.
                        ' Field 41 is set to 1, fields 13 and 16 (which later receive dec_total
                        ' and dec_vat_amount) are zeroed, and field 6 is emptied. The new values
                        ' are then written and saved again.
                        If rs2.Item("int_task") = 1 Then
                            strAudit &= setAdkField(pData, 8, 41, 1)
                            strAudit &= setAdkField(pData, 8, 13, 0)
                            strAudit &= setAdkField(pData, 8, 16, 0)
                            strAudit &= setAdkField(pData, 8, 6, "")
                            rReturn = ADK.Api.AdkUpdate(pData)
                            If rReturn.lRc <> 0 Then handleAdkError(rReturn, CType(0, ADK.Api.ADK_ERROR_TEXT_TYPE), "")
                        End If
                        strAudit &= setAdkField(pData, 8, 1, nodeContent(rs2.Item("str_data"), "str_supplier_number", Chr(0)))
                        strAudit &= setAdkField(pData, 8, 2, nodeContent(rs2.Item("str_data"), "str_supplier_name", Chr(0)))
                        Dim txtCustomerNumber = nodeContent(rs2.Item("str_data"), "str_customer_number", "")
                        If txtCustomerNumber <> "" Then strAudit &= setAdkField(pData, 8, 7, txtCustomerNumber)
                        strAudit &= setAdkField(pData, 8, 41, nodeContent(rs2.Item("str_data"), "int_ignore_check_invnr", Chr(0)))
                        strAudit &= setAdkField(pData, 8, 6, nodeContent(rs2.Item("str_data"), "str_invoice_number", Chr(0)))
                        strAudit &= setAdkField(pData, 8, 4, nodeContent(rs2.Item("str_data"), "str_organisation_number", Chr(0)))
                        strAudit &= setAdkField(pData, 8, 8, nodeContent(rs2.Item("str_data"), "str_invoice_date", Chr(0)))
                        strAudit &= setAdkField(pData, 8, 9, nodeContent(rs2.Item("str_data"), "str_due_date", Chr(0)))
                        ' The currency code goes to field 10 only when present and the variant
                        ' from getVismaVariant(str_parameter1) is not 4; the same two conditions
                        ' later choose the amount field for each row.
                        Dim activeVismaOrder = getVismaVariant(rs1.Item("str_parameter1"))
                        Dim txtCurrencycode = nodeContent(rs2.Item("str_data"), "str_currency_code", "")
                        If activeVismaOrder <> 4S Then
                            If txtCurrencycode <> "" Then strAudit &= setAdkField(pData, 8, 10, nodeContent(rs2.Item("str_data"), "str_currency_code", Chr(0)))
                        End If
                        ' Totals default to "0" when missing; field 20 is set to 0 here, while the
                        ' status-4 path sets it to 1.
                        strAudit &= setAdkField(pData, 8, 13, nodeContent(rs2.Item("str_data"), "dec_total", "0"))
                        strAudit &= setAdkField(pData, 8, 16, nodeContent(rs2.Item("str_data"), "dec_vat_amount", "0"))
                        strAudit &= setAdkField(pData, 8, 20, 0)
                        strAudit &= setAdkField(pData, 8, 42, nodeContent(rs2.Item("str_data"), "document", Chr(0)))

                        ' Dumps all header fields as "field = value" pairs; the same dump repeats
                        ' at each stage so the invoice state can be compared step by step in the
                        ' log.
                        log("Invoice so far:  " & Join(getAllAdkFieldValues(pData).Select(Function(r) String.Format("{0} = {1}", r.Key, r.Value)).ToArray(), ", "))

                        ' Status "3" adds object fields, account rows and the certification fields
                        ' 19 and 18; any other status only sets field 19 to 0.
                        If nodeContent(rs2.Item("str_data"), "int_status", Chr(0)) = "3" Then
                            ' All entered invoices are defbokf on import to Visma, so we need to adjust for that here (if using the defbokf function)
                            Dim txtObject = nodeContent(rs2.Item("str_data"), "str_profit_centre", "")
                            If txtObject <> "" Then strAudit &= setAdkField(pData, 8, 22, txtObject)
                            txtObject = nodeContent(rs2.Item("str_data"), "str_project", "")
                            If txtObject <> "" Then strAudit &= setAdkField(pData, 8, 21, txtObject)

                            log("Invoice so far, after defbokning:  " & Join(getAllAdkFieldValues(pData).Select(Function(r) String.Format("{0} = {1}", r.Key, r.Value)).ToArray(), ", "))

                            If rs2.Item("int_task") = 1 Then rReturn = ADK.Api.AdkUpdate(pData)
                            If rReturn.lRc <> 0 Then handleAdkError(rReturn, CType(0, ADK.Api.ADK_ERROR_TEXT_TYPE), "")

                            ' As with sales invoices, the row block holds one structure per
                            ' "<row>" and head field 37 receives that count, but only rows whose
                            ' int_insertspcs is "1" are filled in here.
                            Dim vrdRows = occurrences(rs2.Item("str_data"), "<row>")
                            If sync_debug Then log("Creating rRowData")
                            Dim rRowData = ADK.Api.AdkCreateDataRow(9, vrdRows)
                            strAudit += vbCrLf
                            Dim documentNumber = rs2.Item("str_updateid")
                            If sync_debug Then log("Running AdkGetDataRow")

                            ' Keyed by the payload row index i. Each entry keeps the accrual start
                            ' date, the months, the counter account, the invoice number after
                            ' toSQLstr and the row's cost account. The accruals can then be added
                            ' once the invoice itself has been committed.
                            Dim rowsWithPeriodicAjustments As New Dictionary(Of String, Dictionary(Of String, String))
                            ' First, add all regular ajustments
                            For i = 0 To vrdRows - 1
                                ' Rows without int_insertspcs "1" stay as allocated, yet are still
                                ' included in the count set on field 37.
                                If nodeContent(rs2.Item("str_data"), "row[" & i & "]/int_insertspcs", "") = "1" Then
                                    Dim dataRow As Integer = ADK.Api.AdkGetDataRow(rRowData, i)

                                    log("Process this row:  " & Join(getAllAdkFieldValues(dataRow).Select(Function(r) String.Format("{0} = {1}", r.Key, r.Value)).ToArray(), ", "))

                                    strAudit &= setAdkField(dataRow, 9, 11, nodeContent(rs2.Item("str_data"), "row[" & i & "]/str_account_number", Chr(0)))
                                    txtObject = nodeContent(rs2.Item("str_data"), "row[" & i & "]/str_profit_centre", "")
                                    If txtObject <> "" Then strAudit &= setAdkField(dataRow, 9, 12, txtObject)
                                    txtObject = nodeContent(rs2.Item("str_data"), "row[" & i & "]/str_project", "")
                                    If txtObject <> "" Then strAudit &= setAdkField(dataRow, 9, 13, txtObject)
                                    ' The amount is read as text; for invoice type "K" it is
                                    ' negated, which converts it to a number first, so 200 becomes
                                    ' -200.
                                    Dim amountMod = nodeContent(rs2.Item("str_data"), "row[" & i & "]/dec_amount", Chr(0))
                                    If nodeContent(rs2.Item("str_data"), "str_type_of_invoice", Chr(0)) = "K" Then
                                        amountMod = -amountMod
                                    End If
                                    ' With a currency code and a variant other than 4 the amount
                                    ' goes to field 9, otherwise to field 10, matching whether
                                    ' field 10 was set on the header.
                                    If txtCurrencycode <> "" And activeVismaOrder <> 4S Then
                                        strAudit &= setAdkField(dataRow, 9, 9, amountMod)
                                    Else
                                        strAudit &= setAdkField(dataRow, 9, 10, amountMod)
                                    End If
                                    ' Then add any periodic ajustments on top of that
                                    Dim strAccr_startdate = nodeContent(rs2.Item("str_data"), "row[" & i & "]/time_accrual_start_date", "")
                                    Dim intAccr_months = nodeContent(rs2.Item("str_data"), "row[" & i & "]/int_accrual_months", "")
                                    Dim txAccr_defaultcounteraccount = nodeContent(rs2.Item("str_data"), "row[" & i & "]/str_accrual_counter_account", "")
                                    Dim invoiceNumber = toSQLstr(nodeContent(rs2.Item("str_data"), "str_invoice_number", ""))
                                    ' A row counts as an accrual only when time_accrual_start_date
                                    ' is non-empty; months and counter account may still be empty
                                    ' and are passed on unchanged.
                                    If strAccr_startdate <> "" Then
                                        ' Keep track of any periodic ajustment to add after the complete invoice has been added
                                        hasAccruals = True
                                        rowsWithPeriodicAjustments.Add(i, New Dictionary(Of String, String) From {{"accrualStartDate", strAccr_startdate}, {"accrualMonths", intAccr_months}, {"contraAccount", txAccr_defaultcounteraccount}, {"invoiceNumber", invoiceNumber}, {"costAccount", nodeContent(rs2.Item("str_data"), "row[" & i & "]/str_account_number", Chr(0))}})
                                    End If
                                    log("Processing done with result:  " & Join(getAllAdkFieldValues(dataRow).Select(Function(r) String.Format("{0} = {1}", r.Key, r.Value)).ToArray(), ", "))

                                    strAudit += vbCrLf
                                End If
                            Next
                            'Now add regular invioce, or any periodic ajustments for this invoice

                            log("Extracted rows of periodic ajustments:  " & Join(rowsWithPeriodicAjustments.Select(Function(r) String.Format("{0}: {1}", r.Key, r.Value)).ToArray(), ", "))
                            strAudit &= "SUP_INV_HEAD_NROWS=" & vrdRows & vbCrLf
                            rReturn = ADK.Api.AdkSetDouble(pData, 37, CDbl(vrdRows))
                            If rReturn.lRc <> 0 Then handleAdkError(rReturn, CType(0, ADK.Api.ADK_ERROR_TEXT_TYPE), "")
                            If sync_debug Then log("Running SetData")
                            rReturn = ADK.Api.AdkSetData(pData, 36, rRowData)
                            If rReturn.lRc <> 0 Then handleAdkError(rReturn, CType(0, ADK.Api.ADK_ERROR_TEXT_TYPE), "")

                            ' With accruals, the invoice is certified (fields 19 and 18) and
                            ' committed here, because the accrual records need the invoice's
                            ' number. The vismaVariant test passes either way, since this branch
                            ' already requires status "3".
                            If hasAccruals Then
                                strAudit &= setAdkField(pData, 8, 19, 1)
                                strAudit &= setAdkField(pData, 8, 18, nodeContent(rs2.Item("str_data"), "str_attester", Chr(0)))
                                If Not vismaVariant Then
                                    Select Case rs2.Item("int_task")
                                        Case 0 : rReturn = ADK.Api.AdkAdd(pData)
                                        Case 1 : rReturn = ADK.Api.AdkUpdate(pData)
                                    End Select
                                ElseIf nodeContent(rs2.Item("str_data"), "int_status", Chr(0)) = "3" Then
                                    Select Case rs2.Item("int_task")
                                        Case 0 : rReturn = ADK.Api.AdkAdd(pData)
                                        Case 1 : rReturn = ADK.Api.AdkUpdate(pData)
                                    End Select
                                End If
                                If rReturn.lRc <> 0 Then handleAdkError(rReturn, CType(0, ADK.Api.ADK_ERROR_TEXT_TYPE), "")
                                log("invoice containing row with periodic ajustments: " & Join(getAllAdkFieldValues(pData).Select(Function(r) String.Format("{0} = {1}", r.Key, r.Value)).ToArray(), ", "))
                                Dim intNumberForAccrualLog = 0
                                ' Field 0 of the committed invoice is read into an Integer; it
                                ' becomes field 17 of each accrual and appears in the error
                                ' message if adding one fails.
                                rReturn = ADK.Api.AdkGetDouble(pData, 0, intNumberForAccrualLog)
                                ' Adds one struct-80 record per accrual row. The key is the row
                                ' index, used to fetch that row's structure so its field 31 can go
                                ' into field 21; a failed read is ignored and leaves 0. The period
                                ' type is fixed at 6, the series comes from
                                ' str_accrual_verification_series, and AdkDeleteStruct follows
                                ' each add.
                                For Each keyvaluepair In rowsWithPeriodicAjustments
                                    Dim accrualInvoice As Integer = ADK.Api.AdkCreateData(80)
                                    Dim invoiceNumber = keyvaluepair.Key
                                    Dim rowWithAjustment = ADK.Api.AdkGetDataRow(rRowData, invoiceNumber)
                                    log("invoice row with periodic ajustment: " & Join(getAllAdkFieldValues(rowWithAjustment).Select(Function(r) String.Format("{0} = {1}", r.Key, r.Value)).ToArray(), ", "))

                                    Dim accrualStartDate = keyvaluepair.Value("accrualStartDate")
                                    Dim accrualMonths = keyvaluepair.Value("accrualMonths")
                                    Dim contraAccount = keyvaluepair.Value("contraAccount")
                                    Dim invoiceNumberCopy = keyvaluepair.Value("invoiceNumber")
                                    Dim costAccount = keyvaluepair.Value("costAccount")

                                    Dim tmpInt As Integer = 0
                                    Try
                                        tmpInt = getAdkValue(rowWithAjustment, 31, True, False)
                                    Catch ex As Exception
                                    End Try
                                    ' A decimal comma in the months is turned into a dot before
                                    ' toSQLint converts it.
                                    Dim intMonths As Integer = toSQLint(Replace(accrualMonths, ",", "."))
                                    Dim strContraAccount As String = toSQLstr(contraAccount)

                                    strAudit &= setAdkField(accrualInvoice, 80, 2, strContraAccount)
                                    strAudit &= setAdkField(accrualInvoice, 80, 6, accrualStartDate)
                                    strAudit &= setAdkField(accrualInvoice, 80, 12, intMonths)
                                    strAudit &= setAdkField(accrualInvoice, 80, 16, CType(6, ADK.Api.ADK_PERIOD_TYPE))
                                    strAudit &= setAdkField(accrualInvoice, 80, 17, intNumberForAccrualLog)
                                    strAudit &= setAdkField(accrualInvoice, 80, 21, tmpInt)
                                    strAudit &= setAdkField(accrualInvoice, 80, 15, nodeContent(rs2.Item("str_data"), "str_accrual_verification_series", ""))

                                    log("Try inserting accrual row with fields: " & Join(getAllAdkFieldValues(accrualInvoice).Select(Function(r) String.Format("{0} = {1}", r.Key, r.Value)).ToArray(), ", "))

                                    rReturn = ADK.Api.AdkAdd(accrualInvoice)
                                    If rReturn.lRc <> 0 Then handleAdkError(rReturn, CType(0, ADK.Api.ADK_ERROR_TEXT_TYPE), String.Format("Error on adding row for periodic adjustment on supplierinvoice having melroro invoice number {0} and visma given number {1}", invoiceNumberCopy, intNumberForAccrualLog))
                                    ADK.Api.AdkDeleteStruct(accrualInvoice)
                                Next
                            Else
                                ' No accrual rows: only the certification fields are set here, and
                                ' the commit happens in the common block below.
                                strAudit &= setAdkField(pData, 8, 19, 1)
                                strAudit &= setAdkField(pData, 8, 18, nodeContent(rs2.Item("str_data"), "str_attester", Chr(0)))
                            End If
                            log("Invoice so far, after setting certified and the certifiers:  " & Join(getAllAdkFieldValues(pData).Select(Function(r) String.Format("{0} = {1}", r.Key, r.Value)).ToArray(), ", "))
                        Else
                            ' Not defbokning (pre bokning)
                            strAudit &= setAdkField(pData, 8, 19, 0)
                        End If
                    End If
                    ' Common commit for invoices not already committed in the accrual branch.
                    ' Without vismaVariant it always adds or updates. With it, only status "3"
                    ' invoices are committed, so other statuses leave the ADK untouched and the
                    ' check sees rReturn's earlier value.
                    If Not hasAccruals Then
                        log("Invoice so far, invoice to update/insert:  " & Join(getAllAdkFieldValues(pData).Select(Function(r) String.Format("{0} = {1}", r.Key, r.Value)).ToArray(), ", "))

                        If Not vismaVariant Then
                            Select Case rs2.Item("int_task")
                                Case 0 : rReturn = ADK.Api.AdkAdd(pData)
                                Case 1 : rReturn = ADK.Api.AdkUpdate(pData)
                            End Select
                        ElseIf nodeContent(rs2.Item("str_data"), "int_status", Chr(0)) = "3" Then
                            Select Case rs2.Item("int_task")
                                Case 0 : rReturn = ADK.Api.AdkAdd(pData)
                                Case 1 : rReturn = ADK.Api.AdkUpdate(pData)
                            End Select
                        End If
                        If rReturn.lRc <> 0 Then handleAdkError(rReturn, CType(0, ADK.Api.ADK_ERROR_TEXT_TYPE), String.Format("Error on inserting / updating supplierinvoice with melroro invoice number {0}", nodeContent(rs2.Item("str_data"), "str_invoice_number", Chr(0))))
                    End If
                Case 6
                    ' Accrual export for an existing supplier invoice. supplierInvoiceId holds
                    ' time_accrual_start_date and goes to field 6, the field the supplier-invoice
                    ' path also fills with the accrual start date.
                    log("Enter Accrual export")
                    'Fetch data needed
                    Dim supplierInvoiceId = nodeContent(rs2.Item("str_data"), "time_accrual_start_date", Chr(0))
                    Dim intAccr_months = nodeContent(rs2.Item("str_data"), "int_accrual_months", Chr(0))
                    Dim txAccr_defaultcounteraccount = nodeContent(rs2.Item("str_data"), "str_accrual_counter_account", Chr(0))
                    Dim intAccr_rownumber = toSQLint(nodeContent(rs2.Item("str_data"), "int_rownumber", Chr(0)))
                    Dim invoiceNumber = nodeContent(rs2.Item("str_data"), "str_invoice_number", Chr(0))
                    ' Looks up a struct-78 record with sort order 222 and key "A" via AdkFind2,
                    ' reads its field 0 into strCL, and later writes strCL to the accrual's field
                    ' 15. The return codes of these lookup calls are not examined.
                    Dim jobType = "A"
                    Dim pDataCheck As Integer = ADK.Api.AdkCreateData(78)
                    ADK.Api.AdkSetSortOrder(pDataCheck, CType(222, ADK.Api.ADK_SORT_ORDER))
                    ADK.Api.AdkSetStr(pDataCheck, 0, jobType)
                    ADK.Api.AdkFind2(pDataCheck, -1)
                    Dim strCL As String = ""
                    strCL = getAdkValue(pDataCheck, 0, False, False)
                    ADK.Api.AdkDeleteStruct(pDataCheck)
                    ' Reads the document number of the supplierinvoice row linked through
                    ' int_writebackid; if several rows match, the last one read wins, and with
                    ' none it stays 0.
                    Dim vrdcustTypeQRY As String = "select int_documentno from supplierinvoice where id = @writebackid"
                    Dim supplierInvoiceDocumentNumberQRY As SqlCommand = New SqlCommand(vrdcustTypeQRY, conn3)
                    supplierInvoiceDocumentNumberQRY.Parameters.AddWithValue("@writebackid", rs2.Item("int_writebackid"))
                    Dim vrdcustType As SqlDataReader = supplierInvoiceDocumentNumberQRY.ExecuteReader
                    Dim lngintDocumentno As Double = 0
                    Try
                        While vrdcustType.Read
                            lngintDocumentno = vrdcustType.Item("int_documentno")
                        End While
                    Finally
                        vrdcustType.Close()
                    End Try

                    Dim intRownumber As Object = Nothing
                    ' Finds that supplier invoice in the ADK by document number with sort order 14
                    ' and walks its rows through field 36. At the row whose zero-based position
                    ' equals int_rownumber, field 31 is read into intRownumber. Failures here are
                    ' only logged, and the structure is freed in Finally.
                    Dim pDataSupP As Integer = ADK.Api.AdkCreateData(8)
                    Try
                        If rReturn.lRc <> 0 Then handleAdkError(rReturn, CType(0, ADK.Api.ADK_ERROR_TEXT_TYPE), "")
                        rReturn = ADK.Api.AdkSetSortOrder(pDataSupP, CType(14, ADK.Api.ADK_SORT_ORDER))
                        If rReturn.lRc = 0 Then
                            rReturn = ADK.Api.AdkSetDouble(pDataSupP, 0, lngintDocumentno)
                            If rReturn.lRc <> 0 Then handleAdkError(rReturn, CType(0, ADK.Api.ADK_ERROR_TEXT_TYPE), "")
                            rReturn = ADK.Api.AdkFind2(pDataSupP, -1)
                            If rReturn.lRc <> 0 Then handleAdkError(rReturn, CType(0, ADK.Api.ADK_ERROR_TEXT_TYPE), "")
                            Dim intRows As Integer = 0
                            rReturn = ADK.Api.AdkGetDouble(pDataSupP, 37, intRows)
                            If rReturn.lRc <> 0 Then handleAdkError(rReturn, CType(0, ADK.Api.ADK_ERROR_TEXT_TYPE), "")
                            ' Each AdkGetData call loads row intDI of field 36 into the
                            ' module-level rData.
                            For intDI = 0 To intRows - 1
                                rReturn = ADK.Api.AdkGetData(pDataSupP, 36, intDI, rData)
                                If rReturn.lRc <> 0 Then handleAdkError(rReturn, CType(0, ADK.Api.ADK_ERROR_TEXT_TYPE), "")
                                If intDI = intAccr_rownumber Then
                                    Try
                                        intRownumber = getAdkValue(rData, 31, True, False)
                                        log(String.Format("Rownumber fetched {0}", intRownumber))
                                    Catch ex As Exception
                                        log("Error on fetching rownumber: " & ex.Message)
                                    End Try
                                End If
                            Next
                        End If
                    Catch ex As Exception
                        log("Error on fetching reference supplierinvoice for accrual " & ex.Message)
                    Finally
                        ADK.Api.AdkDeleteStruct(pDataSupP)
                    End Try
                    'Create accrual row
                    Dim pDataAcc As Integer = ADK.Api.AdkCreateData(80)
                    Try
                        invoiceNumber = lngintDocumentno
                        If intRownumber Is Nothing Then intRownumber = intAccr_rownumber

                        strAudit &= setAdkField(pDataAcc, 80, 6, supplierInvoiceId)
                        strAudit &= setAdkField(pDataAcc, 80, 2, txAccr_defaultcounteraccount)
                        strAudit &= setAdkField(pDataAcc, 80, 12, intAccr_months)
                        strAudit &= setAdkField(pDataAcc, 80, 16, CType(6, ADK.Api.ADK_PERIOD_TYPE))
                        strAudit &= setAdkField(pDataAcc, 80, 17, invoiceNumber)
                        strAudit &= setAdkField(pDataAcc, 80, 21, intRownumber)
                        strAudit &= setAdkField(pDataAcc, 80, 15, strCL)

                        rReturn = ADK.Api.AdkAdd(pDataAcc)
                        If rReturn.lRc <> 0 Then handleAdkError(rReturn, CType(0, ADK.Api.ADK_ERROR_TEXT_TYPE), "Supplierinvoice Accrual - Error adding accrual")
                    Catch ex As Exception
                        Throw New Exception("Error on Accruel insert - externalSyncObjecttypeAccrual: " & strAudit, ex)
                    Finally
                        ADK.Api.AdkDeleteStruct(pDataAcc)
                    End Try
                Case 4
                    If sync_debug Then log("Entry type is SUPPLIER")
                    If sync_debug Then log("Setting fields")
                    ' Supplier; only insert is handled, and an update just logs an error and is
                    ' still marked completed below.
                    pData = ADK.Api.AdkCreateData(12)
                    blnDataCreated = True
                    If rs2.Item("int_task") = 0 Then
                        If sync_debug Then log("Task insert")
                        If sync_debug Then log("Setting fields")
                        strAudit &= setAdkField(pData, 12, 0, nodeContent(rs2.Item("str_data"), "str_number", Chr(0)))
                        strAudit &= setAdkField(pData, 12, 14, nodeContent(rs2.Item("str_data"), "str_organisation_number", Chr(0)))
                        strAudit &= setAdkField(pData, 12, 1, nodeContent(rs2.Item("str_data"), "str_name", Chr(0)))
                        strAudit &= setAdkField(pData, 12, 3, nodeContent(rs2.Item("str_data"), "str_mailing_address", Chr(0)))
                        strAudit &= setAdkField(pData, 12, 4, nodeContent(rs2.Item("str_data"), "str_mailing_address2", Chr(0)))
                        strAudit &= setAdkField(pData, 12, 6, nodeContent(rs2.Item("str_data"), "str_zipcode", Chr(0)))
                        strAudit &= setAdkField(pData, 12, 7, nodeContent(rs2.Item("str_data"), "str_city", Chr(0)))
                        strAudit &= setAdkField(pData, 12, 9, nodeContent(rs2.Item("str_data"), "str_telephone", Chr(0)))
                        strAudit &= setAdkField(pData, 12, 10, nodeContent(rs2.Item("str_data"), "str_telephone2", Chr(0)))
                        strAudit &= setAdkField(pData, 12, 43, nodeContent(rs2.Item("str_data"), "str_email", Chr(0)))
                        strAudit &= setAdkField(pData, 12, 17, nodeContent(rs2.Item("str_data"), "str_bgiro", Chr(0)))
                        strAudit &= setAdkField(pData, 12, 18, nodeContent(rs2.Item("str_data"), "str_pgiro", Chr(0)))
                        strAudit &= setAdkField(pData, 12, 26, nodeContent(rs2.Item("str_data"), "str_code_of_terms_of_payment", Chr(0)))
                        strAudit &= setAdkField(pData, 12, 19, nodeContent(rs2.Item("str_data"), "str_our_customer_number", Chr(0)))
                        rReturn = ADK.Api.AdkAdd(pData)
                        If rReturn.lRc <> 0 Then handleAdkError(rReturn, CType(0, ADK.Api.ADK_ERROR_TEXT_TYPE), "")
                        ' After AdkAdd, field 0 is read as a number into strSupplierNr and saved
                        ' as this entry's int_writebackid.
                        rReturn = ADK.Api.AdkGetDouble(pData, 0, strSupplierNr)
                        If rReturn.lRc <> 0 Then handleAdkError(rReturn, CType(0, ADK.Api.ADK_ERROR_TEXT_TYPE), "")
                        query = New SqlCommand("update external_sync set int_writebackid = @writebackid where id = @id", conn3)
                        query.Parameters.AddWithValue("@writebackid", strSupplierNr)
                        query.Parameters.AddWithValue("@id", rs2.Item("id"))
                        query.ExecuteNonQuery()
                    Else
                        log("ERROR: Insert is currently the only task supported")
                    End If
            End Select
            ' When the entry links to a source row, field 0 of pData is copied back as the
            ' document number of the new invoice and the export error is cleared. For supplier
            ' invoices with status "3", the row's int_status also becomes 3. Other object types
            ' need no write-back here.
            If Not IsDBNull(rs2.Item("int_writebackid")) Then
                Select Case rs2.Item("int_objecttype")
                    Case 2
                        rReturn = ADK.Api.AdkGetDouble(pData, 0, intDocumentNr)
                        If rReturn.lRc <> 0 Then handleAdkError(rReturn, CType(0, ADK.Api.ADK_ERROR_TEXT_TYPE), "")
                        log("Setting invoice number " & intDocumentNr & ", empty error on preinvoice with id " & rs2.Item("int_writebackid"))
                        ' Setting the document number also clears str_exporterror, so the message
                        ' from an earlier failed export disappears once an export succeeds.
                        query = New SqlCommand("update preinvoice set int_documentno = @documentno, str_exporterror = '' where id = @id", conn3)
                        query.Parameters.AddWithValue("@documentno", intDocumentNr)
                        query.Parameters.AddWithValue("@id", rs2.Item("int_writebackid"))
                        query.ExecuteNonQuery()
                    Case 3
                        rReturn = ADK.Api.AdkGetDouble(pData, 0, intDocumentNr)
                        If rReturn.lRc <> 0 Then handleAdkError(rReturn, CType(0, ADK.Api.ADK_ERROR_TEXT_TYPE), "")
                        log("Setting document number " & intDocumentNr & ", empty error on supplierinvoice with id " & rs2.Item("int_writebackid"))
                        Dim supplierinvoiceQRY As String = ""
                        If nodeContent(rs2.Item("str_data"), "int_status", Chr(0)) = "3" Then
                            supplierinvoiceQRY = "update supplierinvoice set int_status = 3, int_documentno = @documentno, str_exporterror = '' where id = @id"
                        Else
                            supplierinvoiceQRY = "update supplierinvoice set int_documentno = @documentno, str_exporterror = '' where id = @id"
                        End If
                        query = New SqlCommand(supplierinvoiceQRY, conn3)
                        query.Parameters.AddWithValue("@documentno", intDocumentNr)
                        query.Parameters.AddWithValue("@id", rs2.Item("int_writebackid"))
                        query.ExecuteNonQuery()
                End Select
            End If
            ' The flag is cleared before deleting so that, if the delete's error handling raises,
            ' the Catch block does not delete the same structure again.
            If blnDataCreated Then
                blnDataCreated = False
                rReturn = ADK.Api.AdkDeleteStruct(pData)
                If rReturn.lRc <> 0 Then handleAdkError(rReturn, CType(0, ADK.Api.ADK_ERROR_TEXT_TYPE), "")
            End If
            ' Marks the entry done with the server's current time and stores the audit text; id is
            ' the module-level entry id used for every external_sync update here.
            log("Completed processing external_sync.id: " & id)
            Dim sQRY As String = "update external_sync set time_completed = getdate(), str_debugdata = @debugdata where id = @id"
            query = New SqlCommand(sQRY, conn3)
            query.Parameters.AddWithValue("@debugdata", strAudit)
            query.Parameters.AddWithValue("@id", id)
            query.ExecuteNonQuery()
            If sync_debug Then log("Completed processEntry")
        Catch ex As Exception
            ' On failure the error text from Err.Description, which reflects the caught exception,
            ' is saved on the entry with the partial audit; time_completed stays unset.
            log("Aborted processing external_sync.id: " & id)
            log(ex.ToString)
            ' The structure is freed only if this call still owns it, and the return code is not
            ' examined because an error is already being handled.
            If blnDataCreated Then ADK.Api.AdkDeleteStruct(pData)
            Try
                Dim strSQLX = "update external_sync set str_error = @error, str_debugdata = @debugdata where id = @id"
                query = New SqlCommand(strSQLX, conn3)
                query.Parameters.AddWithValue("@error", Err.Description)
                query.Parameters.AddWithValue("@debugdata", strAudit)
                query.Parameters.AddWithValue("@id", id)
                query.ExecuteNonQuery()

                ' For linked sales invoices the error, cut to 255 characters, goes to
                ' preinvoice.str_exporterror.
                If Not IsDBNull(rs2.Item("int_writebackid")) And rs2.Item("int_objecttype") = 2 Then
                    log("Setting exporterror on preinvoice with id " & rs2.Item("int_writebackid"))
                    query = New SqlCommand("update preinvoice set str_exporterror = @exporterror where id = @id", conn3)
                    query.Parameters.AddWithValue("@exporterror", Left(Err.Description, 255))
                    query.Parameters.AddWithValue("@id", rs2.Item("int_writebackid"))
                    query.ExecuteNonQuery()
                End If

                If Not IsDBNull(rs2.Item("int_writebackid")) And rs2.Item("int_objecttype") = 3 Then
                    log("Setting exporterror and status on supplierinvoice with id " & rs2.Item("int_writebackid"))
                    ' For linked supplier invoices the error is stored and the status rolled back:
                    ' 2 with no document number becomes 1, 3 becomes 6, and anything else is kept.
                    ' A status-2 row that already has document number 5 therefore keeps status 2.
                    query = New SqlCommand("update supplierinvoice set str_exporterror = @exporterror, int_status = (case when int_status = 2 and isnull(int_documentno, 0) = 0 then 1 when int_status = 3 then 6 else int_status end) where id = @id", conn3)
                    query.Parameters.AddWithValue("@exporterror", Left(Err.Description, 255))
                    query.Parameters.AddWithValue("@id", rs2.Item("int_writebackid"))
                    query.ExecuteNonQuery()
                End If

            Catch ex2 As Exception
                ' Failures while recording the error are only logged, so the Catch block itself
                ' does not rethrow them.
                log(ex2.ToString)
            End Try
        End Try
        ' Reached after both success and a handled failure.
        syncStatus = True
    End Sub

End Module
