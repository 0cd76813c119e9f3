' Exports one queued entry into a second accounting database reached over OLE DB. It branches on
' rs2's int_objecttype to write a customer (Kund), a project (Pt), a preinvoice as an order header
' plus lines (Ord, OrderLn), or a supplier invoice plus account rows (LevFakt, SubTr). Field
' values come from the markup in rs2's str_data through nodeContent and are concatenated into SQL
' text, with date literals shaped for Access or SQL Server according to rs1's str_parameter1. New
' keys come from max(Id)+1 lookups or from Ftgpar counters that are read before they are
' incremented. Results and errors are then written back over conn3 to external_sync and, when
' int_writebackid is set, to the preinvoice or supplierinvoice row, with the accumulated SQL text
' kept as debug data.
Partial Module MelroroBL
    ''' <summary>
    ''' Takes no arguments and returns nothing. It reads rs1, rs2 and id and uses connbl, conn3 and
    ''' query, so those must already hold usable values when it is called. Exceptions raised in the
    ''' main body are caught at the end, so a failed entry shows up as str_error in external_sync
    ''' and, for preinvoices and supplier invoices, as str_exporterror on the source row.
    ''' </summary>
    Public Sub processEntryBL()

        ' Every insert or update sent to the target is appended here before it is executed, so
        ' after a failure the text also ends with the statement that failed. Both the completion
        ' update and the error handler store it in external_sync.str_debugdata. Ftgpar counter
        ' reads and updates are not appended.
        Dim strdata As String = ""
        Dim strSQL As String = ""
        ' Chooses the literal syntax for every date below. Any str_parameter1 containing SQLOLEDB,
        ' for example a connection string with Provider=SQLOLEDB, switches to "SQL" quoted
        ' strings. Everything else is treated as Access, with #...# literals and Null.
        Dim typen As String = "Access"
        If rs1("str_parameter1").ToString().Contains("SQLOLEDB") Then typen = "SQL"

        ' Ends up as the document number written back at the end: the F001 counter for a new
        ' preinvoice, the L001 counter for a new supplier invoice, or str_updateid for a changed
        ' one. For customers and projects it stays 0 and is not written back.
        Dim posid As Integer
        ' Order number shared by the Ord header and every OrderLn row of a preinvoice. It is taken
        ' from the F006 counter, so its starting 1 survives only if that Ftgpar row is missing.
        Dim orderid As Integer
        ' Built from the salesman name below and stored in the [User] column of both Ord and
        ' LevFakt.
        Dim fakturanummer As String
        ' Id of the LevFakt row: max(Id)+1 for inserts, or looked up by LopNr for changes. It is
        ' reused as BatchId on every SubTr row, so account rows point at their invoice header.
        Dim invoiceid As Integer = 0
        ' Holds the step by which the F006 counter is advanced (read from F038, default 1). It is
        ' later reused to hold the LopNr found by the duplicate supplier-invoice check.
        Dim tempInt As Integer = 0
        Dim x As String = ""
        Dim cmd As OleDb.OleDbCommand

        ' Filled from Par_text20 of the Ftgpar row A001. It is later compared as text, character
        ' by character and not as a number, against a fixed threshold to decide whether LevFakt
        ' inserts include the PausaUppdatering column.
        Dim d1 As String = ""

        Try
            If sync_debug Then log("Entering processEntryBL")

            ' Opens connbl from rs1's str_parameter1. Every OleDb command below runs on it, and on
            ' the success path it is closed just before the completion update.
            openblconnection(connbl, rs1("str_parameter1"))

            d1 = ""
            ' Runs for every entry type, although d1 is consulted only by the supplier-invoice
            ' insert. If Ftgpar has no A001 row, d1 keeps its empty value.
            Dim cmd11 As New OleDb.OleDbCommand("select Par_text20 from Ftgpar where id = 'A001'", connbl)
            Dim dr11 As OleDb.OleDbDataReader = cmd11.ExecuteReader
            If dr11.Read Then d1 = dr11("Par_text20")
            dr11.Close()

            ' Starting values. invoiceid and orderid fall back to 1 when no max Id or counter is
            ' found, tempInt to a step of 1 when F038 is missing, and posid to 0 for entry types
            ' that never assign it.
            invoiceid = 1
            posid = 0
            orderid = 1
            tempInt = 1
            ' Initials from str_salesman: the first character, plus the character after the first
            ' space. For example, "Ab Cd Ef" trims to itself, Left gives "A", InStr finds the
            ' space at position 3 and Mid from position 4 gives "C", so the result is "AC". A name
            ' without a space gives one letter, and an empty name gives "".
            fakturanummer = Left(Trim(rs2("str_salesman")), 1)
            If InStr(Trim(rs2("str_salesman")), " ") > 0 Then fakturanummer = fakturanummer + Mid(Trim(rs2("str_salesman")), InStr(Trim(rs2("str_salesman")), " ") + 1, 1)

            ' Values other than 0 to 3 match no case, so nothing is exported, yet the entry still
            ' runs the write-back check and is marked completed.
            Select Case rs2("int_objecttype")
                Case 0 'Customer
                    If sync_debug Then log("Entry type is CUSTOMER")

                    ' Only int_task 0 is exported for customers. Any other task falls through, and
                    ' the entry is marked completed without touching Kund.
                    If rs2("int_task") = 0 Then 'New
                        If sync_debug Then log("Entry action is INSERT")

                        ' The next customer Id is the current maximum plus one, so 41 becomes 42.
                        ' An empty Kund table returns a null maximum, so newid keeps its starting
                        ' value 1.
                        Dim newid As Integer = 1
                        Dim cmd3 As New OleDb.OleDbCommand("select max(Id) as maxid from Kund", connbl)
                        Dim dr3 As OleDb.OleDbDataReader = cmd3.ExecuteReader
                        If dr3.Read Then
                            If Not IsDBNull(dr3("maxid")) Then newid = dr3("maxid") + 1
                        End If
                        dr3.Close()

                        ' Every value, the numeric Id included, is sent as a quoted string passed
                        ' through toSQLstr. Each text is cut with Left to the width used for its
                        ' column, such as 15 characters for Orgnr and 80 for Email. The assigner
                        ' goes to Name and the invoice name to YourRef.
                        strSQL = "insert into Kund (" & vbNewLine &
                            "Id, " & vbNewLine &
                            "Orgnr, " & vbNewLine &
                            "Name, " & vbNewLine &
                            "YourRef, " & vbNewLine &
                            "Box, " & vbNewLine &
                            "Zip, " & vbNewLine &
                            "City, " & vbNewLine &
                            "Telephone, " & vbNewLine &
                            "Prislista, " & vbNewLine &
                            "Mobil, " & vbNewLine &
                            "Telefax, " & vbNewLine &
                            "Email " & vbNewLine &
                            ") values (" & vbNewLine &
                            "'" & toSQLstr(newid) & "', " & vbNewLine &
                            "'" & toSQLstr(Left(nodeContent(rs2("str_data"), "str_corporateno", ""), 15)) & "', " & vbNewLine &
                            "'" & toSQLstr(Left(nodeContent(rs2("str_data"), "str_assigner", ""), 40)) & "', " & vbNewLine &
                            "'" & toSQLstr(Left(nodeContent(rs2("str_data"), "str_invoice_name", ""), 40)) & "', " & vbNewLine &
                            "'" & toSQLstr(Left(nodeContent(rs2("str_data"), "str_invoice_address1", ""), 40)) & "', " & vbNewLine &
                            "'" & toSQLstr(Left(nodeContent(rs2("str_data"), "str_invoice_postcode", ""), 10)) & "', " & vbNewLine &
                            "'" & toSQLstr(Left(nodeContent(rs2("str_data"), "str_invoice_city", ""), 40)) & "', " & vbNewLine &
                            "'" & toSQLstr(Left(nodeContent(rs2("str_data"), "str_invoice_phone", ""), 20)) & "', " & vbNewLine &
                            "'" & toSQLstr(Left(nodeContent(rs2("str_data"), "str_pricelist", ""), 20)) & "', " & vbNewLine &
                            "'" & toSQLstr(Left(nodeContent(rs2("str_data"), "str_invoice_mobile", ""), 20)) & "', " & vbNewLine &
                            "'" & toSQLstr(Left(nodeContent(rs2("str_data"), "str_invoice_fax", ""), 20)) & "', " & vbNewLine &
                            "'" & toSQLstr(Left(nodeContent(rs2("str_data"), "str_invoice_email", ""), 80)) & "'" & vbNewLine &
                            ")"

                        strdata = strdata & strSQL

                        cmd = New OleDb.OleDbCommand(strSQL, connbl)
                        cmd.ExecuteNonQuery()

                        ' The new customer Id is stored in this entry's
                        ' external_sync.int_writebackid, keyed by rs2's id. CInt turns newid into
                        ' an integer, which is then rendered as text in x for the statement.
                        x = CInt(newid)
                        query = New System.Data.SqlClient.SqlCommand("update external_sync set int_writebackid = " & x & " where id = " & rs2("id"), conn3)
                        query.ExecuteNonQuery()
                    End If

                Case 1 'Project
                    If sync_debug Then log("Entry type is PROJECT")
                    ' Kept at 0, so both the project insert and both project updates write Sparr
                    ' as 0.
                    Dim intSparr = 0

                    Dim strStartdatum = ""
                    Dim strSlutdatum = ""
                    ' Access form: the first 20 characters of the node go through accessDateValue,
                    ' which rejects any '#', and are wrapped as #value#. A missing or empty node
                    ' gives "##", which is replaced by the keyword Null so the column stays empty.
                    If typen = "Access" Then
                        strStartdatum = "#" & accessDateValue(toSQLstr(Left(nodeContent(rs2("str_data"), "time_start", ""), 20))) & "#"
                        If strStartdatum = "" Or strStartdatum = "##" Then strStartdatum = "Null"
                        strSlutdatum = "#" & accessDateValue(toSQLstr(Left(nodeContent(rs2("str_data"), "time_end", ""), 20))) & "#"
                        If strSlutdatum = "" Or strSlutdatum = "##" Then strSlutdatum = "Null"
                    Else
                        ' SQL Server form: the text is sent quoted, leaving the conversion to a
                        ' date to the server.
                        strStartdatum = "'" & toSQLstr(Left(nodeContent(rs2("str_data"), "time_start", ""), 20)) & "'"
                        If strStartdatum = "" Then strStartdatum = "null"
                        strSlutdatum = "'" & toSQLstr(Left(nodeContent(rs2("str_data"), "time_end", ""), 20)) & "'"
                        If strSlutdatum = "" Then strSlutdatum = "null"
                    End If

                    ' int_task 0 inserts and 1 updates. Other values do nothing for projects.
                    Select Case rs2("int_task")
                        Case 0 ' New

                            ' str_project becomes the Pt key, so a project without one is refused.
                            ' The message reaches external_sync.str_error through the outer
                            ' handler.
                            If nodeContent(rs2("str_data"), "str_project", vbNullChar) = "" Then
                                Throw New Exception("Projekt måste ha ett projektnummer för att kunna exporteras")
                            End If

                            ' str_project, cut to 16 characters, becomes Id. str_workingsite
                            ' becomes Name, str_no becomes KundId and str_invoice_name becomes
                            ' Kontaktperson. Status and Kategori are written empty and Prefix as
                            ' '0'. The comment text goes to Remarks without truncation.
                            strSQL = "insert into Pt (" & vbNewLine &
                                "Id, " & vbNewLine &
                                "Name, " & vbNewLine &
                                "Remarks, " & vbNewLine &
                                "Status, " & vbNewLine &
                                "Kategori, " & vbNewLine &
                                "Prefix, " & vbNewLine &
                                "KundId, " & vbNewLine &
                                "Ansvarig, " & vbNewLine &
                                "StartDatum, " & vbNewLine &
                                "SlutDatum, " & vbNewLine &
                                "Sparr, " & vbNewLine &
                                "Kontaktperson " & vbNewLine &
                                ") values (" & vbNewLine &
                                "'" & toSQLstr(Left(nodeContent(rs2("str_data"), "str_project", ""), 16)) & "', " & vbNewLine &
                                "'" & toSQLstr(Left(nodeContent(rs2("str_data"), "str_workingsite", ""), 40)) & "', " & vbNewLine &
                                "'" & toSQLstr(nodeContent(rs2("str_data"), "str_comment", "")) & "', " & vbNewLine &
                                "'', " & vbNewLine &
                                "'', " & vbNewLine &
                                "'0', " & vbNewLine &
                                "'" & toSQLstr(Left(nodeContent(rs2("str_data"), "str_no", ""), 8)) & "', " & vbNewLine &
                                "'" & toSQLstr(Left(nodeContent(rs2("str_data"), "str_manager", ""), 40)) & "', " & vbNewLine &
                                strStartdatum & ", " & vbNewLine &
                                strSlutdatum & ", " & vbNewLine &
                                intSparr & ", " & vbNewLine &
                                "'" & toSQLstr(Left(nodeContent(rs2("str_data"), "str_invoice_name", ""), 80)) & "'" & vbNewLine &
                                ")"

                            strdata = strdata & strSQL

                            cmd = New OleDb.OleDbCommand(strSQL, connbl)
                            cmd.ExecuteNonQuery()

                        Case 1 ' Change
                            ' The row to change is found by str_updateid in both branches, not by
                            ' str_project, so the Pt Id itself is never rewritten. When
                            ' str_project is present, every mapped column is overwritten. When it
                            ' is empty, only Sparr is set.
                            If nodeContent(rs2("str_data"), "str_project", "") <> "" Then
                                strSQL = "update Pt set " & vbNewLine &
                                    "Name = '" & toSQLstr(Left(nodeContent(rs2("str_data"), "str_workingsite", ""), 40)) & "', " & vbNewLine &
                                    "Remarks = '" & toSQLstr(nodeContent(rs2("str_data"), "str_comment", "")) & "', " & vbNewLine &
                                    "Status = '', " & vbNewLine &
                                    "Kategori = '', " & vbNewLine &
                                    "Prefix = '0', " & vbNewLine &
                                    "KundId = '" & toSQLstr(Left(nodeContent(rs2("str_data"), "str_no", ""), 8)) & "', " & vbNewLine &
                                    "Ansvarig = '" & toSQLstr(Left(nodeContent(rs2("str_data"), "str_manager", ""), 40)) & "', " & vbNewLine &
                                    "StartDatum = " & strStartdatum & ", " & vbNewLine &
                                    "SlutDatum = " & strSlutdatum & ", " & vbNewLine &
                                    "Sparr = " & intSparr & ", " & vbNewLine &
                                    "Kontaktperson = '" & toSQLstr(Left(nodeContent(rs2("str_data"), "str_invoice_name", ""), 80)) & "' " & vbNewLine &
                                    "where Id = '" & toSQLstr(rs2("str_updateid")) & "'"

                                strdata = strdata & strSQL

                                cmd = New OleDb.OleDbCommand(strSQL, connbl)
                                cmd.ExecuteNonQuery()
                            Else 'uppdatera bara sparr för projektet
                                strSQL = "update Pt set " & vbNewLine &
                                    "Sparr = " & intSparr & " " & vbNewLine &
                                    "where Id = '" & toSQLstr(rs2("str_updateid")) & "'"

                                strdata = strdata & strSQL

                                cmd = New OleDb.OleDbCommand(strSQL, connbl)
                                cmd.ExecuteNonQuery()
                            End If

                    End Select

                Case 2 'Preinvoice
                    If sync_debug Then log("Entry type is INVOICE")
                    ' Only new preinvoices are exported, and other int_task values do nothing
                    ' here. The counter steps below must run in this order, because each value is
                    ' read before its counter is advanced.
                    If rs2("int_task") = 0 Then 'New
                        'Hämta próximo número documento
                        Dim qtxt = ""

                        ' Each counter lookup or update is wrapped so that a failure is rethrown
                        ' with the SQL text that failed, keeping the original exception as
                        ' InnerException. The value read here is the step for F006; without an
                        ' F038 row, tempInt stays 1.
                        Try
                            qtxt = "select Par_long from Ftgpar where Id = 'F038'"
                            Dim cmd10 As New OleDb.OleDbCommand(qtxt, connbl)
                            Dim dr10 As OleDb.OleDbDataReader = cmd10.ExecuteReader
                            If dr10.Read Then tempInt = dr10("Par_long")
                            dr10.Close()
                        Catch ex As Exception
                            Throw New Exception("ERROR sql: " & qtxt, ex)
                        End Try

                        ' orderid is the F006 value before the increment below. For example, F006
                        ' = 500 and F038 = 1 give order number 500 and leave F006 at 501.
                        Try
                            qtxt = "select Par_long from Ftgpar where Id = 'F006'"
                            Dim cmd6 As New OleDb.OleDbCommand(qtxt, connbl)
                            Dim dr6 As OleDb.OleDbDataReader = cmd6.ExecuteReader
                            If dr6.Read Then orderid = dr6("Par_long")
                            dr6.Close()
                        Catch ex As Exception
                            Throw New Exception("ERROR sql: " & qtxt, ex)
                        End Try

                        'Uppdatera númerot i systemparametern
                        Try
                            ' Advances F006 by tempInt rather than by 1, so the F038 value decides
                            ' how far the order counter moves per export.
                            qtxt = "update Ftgpar set Par_long = Par_long + " & tempInt & " where Id = 'F006'"
                            cmd = New OleDb.OleDbCommand(qtxt, connbl)
                            cmd.ExecuteNonQuery()
                        Catch ex As Exception
                            Throw New Exception("ERROR sql: " & qtxt, ex)
                        End Try

                        'Hämta próximo numero fakturaid
                        Try
                            ' posid becomes the invoice number. It is stored as FaktNr on the Ord
                            ' row and later written to preinvoice.int_documentno.
                            qtxt = "select Par_long from Ftgpar where Id = 'F001'"
                            Dim cmd7 As New OleDb.OleDbCommand(qtxt, connbl)
                            Dim dr7 As OleDb.OleDbDataReader = cmd7.ExecuteReader
                            If dr7.Read Then posid = dr7("Par_long")
                            dr7.Close()
                        Catch ex As Exception
                            Throw New Exception("ERROR sql: " & qtxt, ex)
                        End Try

                        'Uppdatera fakturaid en systemparametern
                        Try
                            ' F001 moves by exactly 1, independent of tempInt.
                            qtxt = "update Ftgpar set Par_long = Par_long + 1 where Id = 'F001'"
                            Dim cmd8 As New OleDb.OleDbCommand(qtxt, connbl)
                            cmd8.ExecuteNonQuery()
                        Catch ex As Exception
                            Throw New Exception("ERROR sql: " & qtxt, ex)
                        End Try

                        Dim strOrderDatum = ""
                        Dim strFaktDatum = ""
                        Dim strLeveransDatum = ""
                        Dim strForfallodatum = ""
                        Dim strFaktStop As String = ""
                        Dim strBearbetas As String = ""
                        Dim strAvtalkvm_slut As String = ""

                        ' The order date comes from the time_date node when it is non-empty,
                        ' otherwise from rs2's time_created. strOrderDatum keeps the first 10
                        ' characters, strBearbetas holds the whole value for now, and
                        ' strAvtalkvm_slut is that date plus 30 days, also cut to 10 characters.
                        If nodeContent(rs2("str_data"), "time_date", "") <> "" Then 'datum för order
                            ' The untruncated value is kept so that the full timestamp, not only
                            ' its date, can later fill OrderDatum in Ord and RegDatum and
                            ' [Updated] in OrderLn.
                            strOrderDatum = toSQLstr(Left(nodeContent(rs2("str_data"), "time_date", vbNullChar), 10))
                            strBearbetas = toSQLstr(nodeContent(rs2("str_data"), "time_date", vbNullChar))
                            ' DateAdd returns a Date, so Left works on its string form in the
                            ' current culture, and the 10 characters kept come from that
                            ' culture-dependent text.
                            strAvtalkvm_slut = toSQLstr(Left(DateAdd(DateInterval.Day, 30, nodeContent(rs2("str_data"), "time_date", vbNullChar)), 10))
                        Else
                            ' Used when time_date is empty: rs2's time_created is treated the same
                            ' way, through its string form.
                            strOrderDatum = toSQLstr(Left(rs2("time_created"), 10))
                            strBearbetas = toSQLstr(rs2("time_created"))

                            strAvtalkvm_slut = toSQLstr(Left(DateAdd(DateInterval.Day, 30, rs2("time_created")), 10))
                        End If

                        ' Access literals: strFaktDatum and strLeveransDatum both wrap the order
                        ' date, strForfallodatum wraps the date 30 days later, and strFaktStop
                        ' wraps the full timestamp held in strBearbetas. Only after that copy is
                        ' strBearbetas reused as the fixed default date literal, so moving the
                        ' reassignment earlier would lose the timestamp.
                        If typen = "Access" Then
                            strFaktDatum = "#" & accessDateValue(strOrderDatum) & "#"
                            If strFaktDatum = "" Or strFaktDatum = "##" Then strFaktDatum = "Null"
                            strLeveransDatum = "#" & accessDateValue(strOrderDatum) & "#"
                            If strLeveransDatum = "" Or strLeveransDatum = "##" Then strLeveransDatum = "Null"
                            strForfallodatum = "#" & accessDateValue(strAvtalkvm_slut) & "#"
                            If strForfallodatum = "" Or strForfallodatum = "##" Then strForfallodatum = "Null"
                            strFaktStop = "#" & accessDateValue(strBearbetas) & "#"
                            If strFaktStop = "" Or strFaktStop = "##" Then strFaktStop = "Null"
                            strBearbetas = "#1900-01-01#"
                        Else
                            ' SQL Server literals follow the same mapping, quoted with apostrophes
                            ' instead of #.
                            strFaktDatum = "'" & strOrderDatum & "'"
                            If strFaktDatum = "" Then strFaktDatum = "null"
                            strLeveransDatum = "'" & strOrderDatum & "'"
                            If strLeveransDatum = "" Then strLeveransDatum = "null"
                            strForfallodatum = "'" & strAvtalkvm_slut & "'"
                            If strForfallodatum = "" Then strForfallodatum = "null"
                            strFaktStop = "'" & strBearbetas & "'"
                            If strFaktStop = "" Then strFaktStop = "null"
                            strBearbetas = "'1900-01-01'"
                        End If

                        ' Default payment term in days, used when str_paycond is empty.
                        Dim intBetvillkorSEK = "30"

                        Dim betvillkorText1 = ""
                        Dim betvillkorText2 = ""

                        ' BetVillkor gets the term, and BetVillkorText gets the term followed by "
                        ' dagar netto". An empty str_paycond yields '30' and '30 dagar netto',
                        ' while str_paycond "10" yields '10' and '10 dagar netto'. BetVillkor is
                        ' cut to 3 characters in the insert.
                        If nodeContent(rs2("str_data"), "str_paycond", "") = "" Then
                            betvillkorText1 = intBetvillkorSEK
                            betvillkorText2 = betvillkorText1 & " dagar netto"
                        Else
                            betvillkorText1 = toSQLstr(nodeContent(rs2("str_data"), "str_paycond", vbNullChar))
                            betvillkorText2 = betvillkorText1 & " dagar netto"
                        End If

                        Try
                            ' Values are positional, so adding or removing a column means editing
                            ' both lists at the same place. Typ and OrderTyp are 2. LevDatum and
                            ' FaktDatum both get the order date, FaktNr gets posid, FaktFfDatum
                            ' the date 30 days later and OrderDatum the timestamp in strFaktStop.
                            ' The FaktStop and Bearbetas columns get 0, and [Updated] gets the
                            ' fixed default literal. int_buildservice sets MomsFritt directly, and
                            ' MomsSatsFrakt becomes 0 when it is "0" and 25 otherwise.
                            strSQL = "insert into Ord (" & vbNewLine &
                                "OrderNr, " & vbNewLine &
                                "Typ, " & vbNewLine &
                                "KundId, " & vbNewLine &
                                "[Name], " & vbNewLine &
                                "Street, " & vbNewLine &
                                "Box, " & vbNewLine &
                                "Zip, " & vbNewLine &
                                "City, " & vbNewLine &
                                "CountryKod, " & vbNewLine &
                                "[Language], " & vbNewLine &
                                "DelNr, " & vbNewLine &
                                "DelName, " & vbNewLine &
                                "DelStreet, " & vbNewLine &
                                "DelBox, " & vbNewLine &
                                "DelZip, " & vbNewLine &
                                "DelCity, " & vbNewLine &
                                "OurRef, " & vbNewLine &
                                "YourRef, " & vbNewLine &
                                "Kst, " & vbNewLine &
                                "Kb, " & vbNewLine &
                                "Remark, " & vbNewLine &
                                "TotRabProc, " & vbNewLine &
                                "TotRabBel, " & vbNewLine &
                                "BetVillkor, " & vbNewLine &
                                "BetVillkorText, " & vbNewLine &
                                "LevVillkor, " & vbNewLine &
                                "LevVillkorText, " & vbNewLine &
                                "LevSatt, " & vbNewLine &
                                "LevSattText, " & vbNewLine &
                                "OrderSummaNetto, " & vbNewLine &
                                "OrderSummaBrutto, " & vbNewLine &
                                "OrderMomsSumma, " & vbNewLine &
                                "OrderTotal, " & vbNewLine &
                                "TBProc, " & vbNewLine &
                                "LevDatum, " & vbNewLine &
                                "FaktNr, " & vbNewLine &
                                "FaktDatum, " & vbNewLine &
                                "FaktFfDatum, " & vbNewLine &
                                "FaktStop, " & vbNewLine &
                                "Bearbetas, " & vbNewLine &
                                "RekNr, " & vbNewLine &
                                "[Currency], " & vbNewLine &
                                "Notering, " & vbNewLine &
                                "DelCountry, " & vbNewLine &
                                "Country, " & vbNewLine &
                                "NextLine, " & vbNewLine &
                                "MoneyPayed, " & vbNewLine &
                                "MoneyGot, " & vbNewLine &
                                "MoneyBack, " & vbNewLine &
                                "[User], " & vbNewLine &
                                "YourOrderNr, " & vbNewLine &
                                "OrderDatum, " & vbNewLine &
                                "OrderSummaInPris, " & vbNewLine &
                                "TBBelopp, " & vbNewLine &
                                "ExpAvgift, " & vbNewLine &
                                "Vikt, " & vbNewLine &
                                "Volym, " & vbNewLine &
                                "Frakt, " & vbNewLine &
                                "OresUtj, " & vbNewLine &
                                "OrderSummaRader, " & vbNewLine &
                                "Uppdaterad, " & vbNewLine &
                                "FaUtskriven, " & vbNewLine &
                                "FsUtskriven, " & vbNewLine &
                                "ObUtskriven, " & vbNewLine &
                                "KlarAttFakturera, " & vbNewLine &
                                "MomsFritt, " & vbNewLine &
                                "OrderTyp, " & vbNewLine &
                                "RestorderText, " & vbNewLine &
                                "DelLevererad, " & vbNewLine &
                                "KvittoNr, " & vbNewLine &
                                "DocumentRubrik, " & vbNewLine &
                                "AvtalAntalFaktOmg, " & vbNewLine &
                                "AvtalNextFaktOmg, " & vbNewLine &
                                "AvtalMonthPerFaktOmg, " & vbNewLine &
                                "AvtalNextPeriod, " & vbNewLine &
                                "AvtalFreeMonth, " & vbNewLine &
                                "AvtalKvm, " & vbNewLine &
                                "PayKonto, " & vbNewLine &
                                "OCR_Ref, " & vbNewLine &
                                "OCR_Kronor, " & vbNewLine &
                                "OCR_Ore, " & vbNewLine &
                                "OCR_Check, " & vbNewLine &
                                "Rta, " & vbNewLine &
                                "MomsBelopp1, " & vbNewLine &
                                "MomsBelopp2, " & vbNewLine &
                                "MomsBelopp3, " & vbNewLine &
                                "MomsBelopp4, " & vbNewLine &
                                "MomsBelopp5, " & vbNewLine &
                                "MomsBelopp6, " & vbNewLine &
                                "BuMoms1, " & vbNewLine &
                                "BuMoms2, " & vbNewLine &
                                "BuMoms3, " & vbNewLine &
                                "BuMoms4, " & vbNewLine &
                                "BuMoms5, " & vbNewLine &
                                "BuMoms6, " & vbNewLine &
                                "Moms1Sek, " & vbNewLine &
                                "Moms2Sek, " & vbNewLine &
                                "Moms3Sek, " & vbNewLine &
                                "Moms4Sek, " & vbNewLine &
                                "Moms5Sek, " & vbNewLine &
                                "Moms6Sek, " & vbNewLine &
                                "MomsTotSek, " & vbNewLine &
                                "[Exchange], " & vbNewLine &
                                "AvtalPeriod, " & vbNewLine &
                                "AvtalPeriodT, " & vbNewLine &
                                "AvtalNr, " & vbNewLine &
                                "Kampanj, " & vbNewLine &
                                "OrderSummaRaderInklMoms, " & vbNewLine &
                                "DelRef, " & vbNewLine &
                                "MomsSatsFrakt, " & vbNewLine &
                                "Seller, " & vbNewLine &
                                "[Updated], " & vbNewLine &
                                "UpdatedBy, " & vbNewLine &
                                "KundId2, " & vbNewLine &
                                "JournalNo, " & vbNewLine &
                                "Selected_User, " & vbNewLine &
                                "ByEmail, " & vbNewLine &
                                "Avdelning, " & vbNewLine &
                                "FromOffertNr, " & vbNewLine &
                                "ExporteradFaktura, " & vbNewLine &
                                "ExporteraFaktura, " & vbNewLine &
                                "Cur_Value, " & vbNewLine &
                                "SentToMobile, " & vbNewLine &
                                "BuMoms0, " & vbNewLine &
                                "Ursprung, " & vbNewLine &
                                "Levtyp, " & vbNewLine &
                                "Passed, " & vbNewLine &
                                "ProdGrSumma1, " & vbNewLine &
                                "ProdGrSumma2, " & vbNewLine &
                                "ProdGrSumma3, " & vbNewLine &
                                "MomsBelopp7, " & vbNewLine &
                                "Frakttyp, " & vbNewLine &
                                "KolliId, " & vbNewLine &
                                "autogiro_periodkod, " & vbNewLine &
                                "RotRutSumma, " & vbNewLine &
                                "Pt " & vbNewLine &
                                ") values (" & vbNewLine &
                                orderid & ", " & vbNewLine &
                                "2, " & vbNewLine &
                                "'" & toSQLstr(Left(nodeContent(rs2("str_data"), "str_no", ""), 8)) & "', " & vbNewLine &
                                "'" & toSQLstr(Left(nodeContent(rs2("str_data"), "str_assigner", ""), 40)) & "', " & vbNewLine &
                                "'', " & vbNewLine &
                                "'" & toSQLstr(Left(nodeContent(rs2("str_data"), "str_invoice_address1", ""), 40)) & "', " & vbNewLine &
                                "'" & toSQLstr(Left(nodeContent(rs2("str_data"), "str_invoice_postcode", ""), 10)) & "', " & vbNewLine &
                                "'" & toSQLstr(Left(nodeContent(rs2("str_data"), "str_invoice_city", ""), 10)) & "', " & vbNewLine &
                                "0, " & vbNewLine &
                                "0, " & vbNewLine &
                                "'', " & vbNewLine &
                                "'', " & vbNewLine &
                                "'" & toSQLstr(Left(nodeContent(rs2("str_data"), "str_workingsite", ""), 40)) & "', " & vbNewLine &
                                "'', " & vbNewLine &
                                "'', " & vbNewLine &
                                "'" & toSQLstr(Left(nodeContent(rs2("str_data"), "str_city", ""), 40)) & "', " & vbNewLine &
                                "'" & toSQLstr(Left(nodeContent(rs2("str_data"), "str_salesman", ""), 40)) & "', " & vbNewLine &
                                "'" & toSQLstr(Left(nodeContent(rs2("str_data"), "str_invoice_name", ""), 40)) & "', " & vbNewLine &
                                "'" & toSQLstr(Left(nodeContent(rs2("str_data"), "str_profitcentre", ""), 8)) & "', " & vbNewLine &
                                "'', " & vbNewLine &
                                "'', " & vbNewLine &
                                "0, " & vbNewLine &
                                "0, " & vbNewLine &
                                "'" & toSQLstr(Left(betvillkorText1, 3)) & "', " & vbNewLine &
                                "'" & toSQLstr(Left(betvillkorText2, 40)) & "', " & vbNewLine &
                                "'0', " & vbNewLine &
                                "'', " & vbNewLine &
                                "'0', " & vbNewLine &
                                "'', " & vbNewLine &
                                "0, " & vbNewLine &
                                "0, " & vbNewLine &
                                "0, " & vbNewLine &
                                "0, " & vbNewLine &
                                "0, " & vbNewLine &
                                "" & strFaktDatum & ", " & vbNewLine &
                                posid & ", " & vbNewLine &
                                "" & strLeveransDatum & ", " & vbNewLine &
                                "" & strForfallodatum & ", " & vbNewLine &
                                "0, " & vbNewLine &
                                "0, " & vbNewLine &
                                "'', " & vbNewLine &
                                "'SEK', " & vbNewLine &
                                "'" & toSQLstr(nodeContent(rs2("str_data"), "str_ordertext", "")) & "', " & vbNewLine &
                                "'', " & vbNewLine &
                                "'', " & vbNewLine &
                                "0, " & vbNewLine &
                                "0, " & vbNewLine &
                                "0, " & vbNewLine &
                                "0, " & vbNewLine &
                                "'" & toSQLstr(fakturanummer) & "', " & vbNewLine &
                                "'" & toSQLstr(Left(nodeContent(rs2("str_data"), "str_invoicemarking", ""), 20)) & "', " & vbNewLine &
                                "" & strFaktStop & ", " & vbNewLine &
                                "0, " & vbNewLine &
                                "0, " & vbNewLine &
                                "0, " & vbNewLine &
                                "0, " & vbNewLine &
                                "0, " & vbNewLine &
                                "0, " & vbNewLine &
                                "0, " & vbNewLine &
                                "0, " & vbNewLine &
                                "0, " & vbNewLine &
                                "0, " & vbNewLine &
                                "0, " & vbNewLine &
                                "0, " & vbNewLine &
                                "1, " & vbNewLine &
                                "" & CInt(Val(nodeContent(rs2("str_data"), "int_buildservice", "0"))) & ", " & vbNewLine &
                                "2, " & vbNewLine &
                                "'', " & vbNewLine &
                                "0, " & vbNewLine &
                                "0, " & vbNewLine &
                                "'Faktura', " & vbNewLine &
                                "0, " & vbNewLine &
                                "0, " & vbNewLine &
                                "0, " & vbNewLine &
                                "'', " & vbNewLine &
                                "'', " & vbNewLine &
                                "0, " & vbNewLine &
                                "'', " & vbNewLine &
                                "'', " & vbNewLine &
                                "'', " & vbNewLine &
                                "'', " & vbNewLine &
                                "'', " & vbNewLine &
                                "0, " & vbNewLine &
                                "0, " & vbNewLine &
                                "0, " & vbNewLine &
                                "0, " & vbNewLine &
                                "0, " & vbNewLine &
                                "0, " & vbNewLine &
                                "0, " & vbNewLine &
                                "0, " & vbNewLine &
                                "0, " & vbNewLine &
                                "0, " & vbNewLine &
                                "0, " & vbNewLine &
                                "0, " & vbNewLine &
                                "0, " & vbNewLine &
                                "0, " & vbNewLine &
                                "0, " & vbNewLine &
                                "0, " & vbNewLine &
                                "0, " & vbNewLine &
                                "0, " & vbNewLine &
                                "0, " & vbNewLine &
                                "0, " & vbNewLine &
                                "1, " & vbNewLine &
                                "'', " & vbNewLine &
                                "'', " & vbNewLine &
                                "0, " & vbNewLine &
                                "0, " & vbNewLine &
                                "0, " & vbNewLine &
                                "'', " & vbNewLine &
                                "" & inlineIf(nodeContent(rs2("str_data"), "int_buildservice", "0") = "0", 0, 25) & ", " & vbNewLine &
                                "'', " & vbNewLine &
                                "" & strBearbetas & ", " & vbNewLine &
                                "'', " & vbNewLine &
                                "'', " & vbNewLine &
                                "0, " & vbNewLine &
                                "'', " & vbNewLine &
                                "'', " & vbNewLine &
                                "'', " & vbNewLine &
                                "0, " & vbNewLine &
                                "'', " & vbNewLine &
                                "0, " & vbNewLine &
                                "1, " & vbNewLine &
                                "0, " & vbNewLine &
                                "0, " & vbNewLine &
                                "'', " & vbNewLine &
                                "0, " & vbNewLine &
                                "1, " & vbNewLine &
                                "0, " & vbNewLine &
                                "0, " & vbNewLine &
                                "0, " & vbNewLine &
                                "0, " & vbNewLine &
                                "0, " & vbNewLine &
                                "'', " & vbNewLine &
                                "0, " & vbNewLine &
                                "0, " & vbNewLine &
                                "'" & toSQLstr(Left(nodeContent(rs2("str_data"), "str_project", ""), 16)) & "' " & vbNewLine &
                                ")"

                            strdata = strdata & strSQL

                            cmd = New OleDb.OleDbCommand(strSQL, connbl)
                            cmd.ExecuteNonQuery()

                        Catch ex As Exception
                            Throw New Exception("ERROR sql: " & strSQL, ex)
                        End Try

                        ' occurrences counts the "<row>" markers in str_data. Each row is then
                        ' addressed as row[i] for i from 0 to that count minus one. With no rows
                        ' the loop does not run, and the order keeps only its header.
                        Dim countRows = occurrences(rs2("str_data"), "<row>")

                        Dim rowscount = 0
                        For i = 0 To countRows - 1
                            ' Only rows whose ordertext read returns vbNullChar, the value passed
                            ' as the last argument, are exported. rowscount numbers just those
                            ' rows, so RadNr stays consecutive when rows are skipped: if rows 0
                            ' and 2 qualify and row 1 does not, they get RadNr 1 and 2.
                            If nodeContent(rs2("str_data"), "row[" & i & "]/ordertext", vbNullChar) = vbNullChar Then
                                rowscount = rowscount + 1

                                Dim defaultdatevalueACC = "#1900-01-01#"
                                Dim defaultdatevalueSQL = "'1900-01-01'"

                                ' RegDatum and [Updated] reuse the header's full-timestamp
                                ' literal. DatumFrom and DatumTom get the fixed default date in
                                ' the current dialect's syntax.
                                Dim strRegDatum As String = strFaktStop
                                Dim strUpdatedDatum As String = strFaktStop
                                Dim strStarttdatum = IIf(typen = "Access", defaultdatevalueACC, defaultdatevalueSQL)
                                Dim strSlutdatumn = IIf(typen = "Access", defaultdatevalueACC, defaultdatevalueSQL)

                                Try
                                    ' OrderNr ties each line to the Ord row inserted above.
                                    ' BestAntal and LevAntal both take dec_quantity, PrisNetto and
                                    ' PrisBrutto both take dec_pricesum, aPris takes dec_price and
                                    ' RabattProc takes dec_discount. For rows whose
                                    ' str_type_of_row is "T", Kst and Konto stay empty. Otherwise
                                    ' Kst is the header profit centre, and Konto is rs1's
                                    ' str_parameter3 when int_buildservice is "0" and
                                    ' str_parameter4 otherwise. MomsKod is 1 or 0 on the same
                                    ' test.
                                    strSQL = "insert into OrderLn (" & vbNewLine &
                                        "OrderNr, " & vbNewLine &
                                        "RadNr, " & vbNewLine &
                                        "ProdNr, " & vbNewLine &
                                        "Beskr, " & vbNewLine &
                                        "MomsKod, " & vbNewLine &
                                        "Kb, " & vbNewLine &
                                        "Kst, " & vbNewLine &
                                        "UtskOe, " & vbNewLine &
                                        "UtskFs, " & vbNewLine &
                                        "BestAntal, " & vbNewLine &
                                        "LevAntal, " & vbNewLine &
                                        "LevAntalTot, " & vbNewLine &
                                        "RestAntal, " & vbNewLine &
                                        "PrisTotalInklMoms, " & vbNewLine &
                                        "RabattProc, " & vbNewLine &
                                        "RabattBelopp, " & vbNewLine &
                                        "RegDatum, " & vbNewLine &
                                        "Enhet, " & vbNewLine &
                                        "Vikt, " & vbNewLine &
                                        "Volym, " & vbNewLine &
                                        "[Currency], " & vbNewLine &
                                        "aPris, " & vbNewLine &
                                        "[Typ], " & vbNewLine &
                                        "PrisNetto, " & vbNewLine &
                                        "PrisBrutto, " & vbNewLine &
                                        "PrisMoms, " & vbNewLine &
                                        "TBBelopp, " & vbNewLine &
                                        "PrisIn, " & vbNewLine &
                                        "TBProc, " & vbNewLine &
                                        "aPrisInklMoms, " & vbNewLine &
                                        "AnstId, " & vbNewLine &
                                        "Konto, " & vbNewLine &
                                        "Remark, " & vbNewLine &
                                        "LineType, " & vbNewLine &
                                        "LeveransDatum, " & vbNewLine &
                                        "[Updated], " & vbNewLine &
                                        "UpdatedBy, " & vbNewLine &
                                        "Lagerplats, " & vbNewLine &
                                        "SupressOnInvoice, " & vbNewLine &
                                        "DatumFrom, " & vbNewLine &
                                        "DatumTom, " & vbNewLine &
                                        "Pt " & vbNewLine &
                                        ") values (" & vbNewLine &
                                        "" & orderid & ", " & vbNewLine &
                                        "" & rowscount & ", " & vbNewLine &
                                        "'" & toSQLstr(Left(nodeContent(rs2("str_data"), "row[" & i & "]/str_imported_articleno", ""), 18)) & "', " & vbNewLine &
                                        "'" & toSQLstr(Left(nodeContent(rs2("str_data"), "row[" & i & "]/str_name", ""), 80)) & "', " & vbNewLine &
                                        "" & inlineIf(nodeContent(rs2("str_data"), "int_buildservice", "0") = "0", 1, 0) & ", " & vbNewLine &
                                        "'', " & vbNewLine &
                                        "'" & inlineIf(nodeContent(rs2("str_data"), "row[" & i & "]/str_type_of_row", "") = "T", "", toSQLstr(Left(nodeContent(rs2("str_data"), "str_profitcentre", ""), 8))) & "', " & vbNewLine &
                                        "0, " & vbNewLine &
                                        "0, " & vbNewLine &
                                        "" & toSQLdec(nodeContent(rs2("str_data"), "row[" & i & "]/dec_quantity", "")) & ", " & vbNewLine &
                                        "" & toSQLdec(nodeContent(rs2("str_data"), "row[" & i & "]/dec_quantity", "")) & ", " & vbNewLine &
                                        "0, " & vbNewLine &
                                        "0, " & vbNewLine &
                                        "0, " & vbNewLine &
                                        "" & toSQLdec(nodeContent(rs2("str_data"), "row[" & i & "]/dec_discount", "")) & ", " & vbNewLine &
                                        "0, " & vbNewLine &
                                        "" & strRegDatum & ", " & vbNewLine &
                                        "'" & toSQLstr(Left(nodeContent(rs2("str_data"), "row[" & i & "]/str_unit", ""), 10)) & "', " & vbNewLine &
                                        "0, " & vbNewLine &
                                        "0, " & vbNewLine &
                                        "'SEK', " & vbNewLine &
                                        "" & toSQLdec(nodeContent(rs2("str_data"), "row[" & i & "]/dec_price", "0")) & ", " & vbNewLine &
                                        "2, " & vbNewLine &
                                        "" & toSQLdec(nodeContent(rs2("str_data"), "row[" & i & "]/dec_pricesum", "0")) & ", " & vbNewLine &
                                        "" & toSQLdec(nodeContent(rs2("str_data"), "row[" & i & "]/dec_pricesum", "0")) & ", " & vbNewLine &
                                        "0, " & vbNewLine &
                                        "0, " & vbNewLine &
                                        "0, " & vbNewLine &
                                        "0, " & vbNewLine &
                                        "0, " & vbNewLine &
                                        "'', " & vbNewLine &
                                        "'" & inlineIf(nodeContent(rs2("str_data"), "row[" & i & "]/str_type_of_row", "") = "T", "", inlineIf(nodeContent(rs2("str_data"), "int_buildservice", "0") = "0", rs1("str_parameter3"), rs1("str_parameter4"))) & "', " & vbNewLine &
                                        "'', " & vbNewLine &
                                        "'', " & vbNewLine &
                                        "'', " & vbNewLine &
                                        "" & strUpdatedDatum & ", " & vbNewLine &
                                        "'1', " & vbNewLine &
                                        "'', " & vbNewLine &
                                        "0, " & vbNewLine &
                                        "" & strStarttdatum & ", " & vbNewLine &
                                        "" & strSlutdatumn & ", " & vbNewLine &
                                        "'" & toSQLstr(Left(nodeContent(rs2("str_data"), "str_project", ""), 16)) & "' " & vbNewLine &
                                        ")"

                                    ' Line statements are separated by blank lines in the debug
                                    ' text, unlike the header statement.
                                    strdata = strdata & vbNewLine & vbNewLine & strSQL

                                    cmd = New OleDb.OleDbCommand(strSQL, connbl)
                                    cmd.ExecuteNonQuery()

                                Catch ex As Exception
                                    Throw New Exception("ERROR sql: " & strSQL, ex)
                                End Try
                            End If
                        Next

                    End If

                Case 3 'Supplierinvoice
                    If sync_debug Then log("Entry type is SUPPLIERINVOICE")

                    ' int_task drives the Select below: 0 inserts a LevFakt row and 1 updates one.
                    ' In either case, SubTr rows are added afterwards unless int_status is "4".
                    Dim conn4action = rs2("int_task")

                    Dim levfaktura_exporterad = False
                    ' With str_parameter5 set to "1", new supplier invoices are exported whatever
                    ' their status. levfaktura_exporterad then flags non-insert tasks, which go
                    ' further only when int_status is 3.
                    Dim levfaktura_ny = rs1("str_parameter5") = "1"

                    If levfaktura_ny And conn4action <> 0 Then
                        levfaktura_exporterad = True
                    End If

                    ' Status 3 always proceeds; otherwise only a new invoice (task 0) with
                    ' levfaktura_ny set proceeds. For example, levfaktura_ny set, task 1 and
                    ' status 2 is skipped, while the same entry with task 0 is exported. Skipped
                    ' entries still reach the write-back and completion steps.
                    If toSQLint(nodeContent(rs2("str_data"), "int_status", vbNullChar)) = 3 Or (levfaktura_ny And Not levfaktura_exporterad) Then

                        ' The organisation number is used as the invoice number when present. Only
                        ' a blank or whitespace value falls back to str_invoice_number. The result
                        ' is trimmed and cut to 30 characters both in the duplicate check and in
                        ' FaktNr.
                        Dim invoicenumber As Object = nodeContent(rs2("str_data"), "str_organisation_number", "")
                        If Trim(invoicenumber) = "" Then invoicenumber = nodeContent(rs2("str_data"), "str_invoice_number", "")

                        'Strax kolla att den här inte finns från förut.
                        If nodeContent(rs2("str_data"), "int_ignore_check_invnr", "") <> "1" Then
                            ' Runs unless int_ignore_check_invnr is "1". It matches on supplier
                            ' number (trimmed, first 8 characters) plus invoice number, and only
                            ' the first matching row is read. For an insert, any match aborts the
                            ' entry. For a change, the match is accepted only when its LopNr
                            ' equals str_updateid as text, so the row being changed may match
                            ' itself.
                            Dim cmd5 As New OleDb.OleDbCommand("select LopNr from LevFakt where LevId = '" & toSQLstr(Left(Trim(nodeContent(rs2("str_data"), "str_supplier_number", "")), 8)) & "' and FaktNr = '" & toSQLstr(Left(Trim(invoicenumber), 30)) & "'", connbl)
                            Dim dr5 As OleDb.OleDbDataReader = cmd5.ExecuteReader
                            If dr5.Read Then
                                tempInt = dr5("LopNr")
                                If IsDBNull(tempInt) Then tempInt = 0
                                If rs2("int_task") = 0 Or CStr(tempInt) <> CStr(rs2("str_updateid")) Then
                                    Throw New Exception("Det finns redan en leverantörsfaktura från samma leverantör med samma fakturanummer.")
                                End If
                            End If
                            dr5.Close()
                        End If

                        Dim kst = ""
                        Dim kb = ""

                        Dim egendefineraddimention = "profitcenter"
                        ' rs1's str_parameter2 decides which dimension receives the profit centre:
                        ' "1" puts it in kb (the Kb column), and anything else puts it in kst
                        ' (Kst). The other dimension stays empty.
                        If rs1("str_parameter2") = "1" Then egendefineraddimention = "costobject"

                        If egendefineraddimention = "profitcenter" Then
                            kst = nodeContent(rs2("str_data"), "str_profit_centre", vbNullChar)
                        Else
                            kb = nodeContent(rs2("str_data"), "str_profit_centre", vbNullChar)
                        End If

                        Dim strFaktumDatum = ""
                        Dim strForfallodatum = ""

                        ' Same date handling as for projects: Access values go through
                        ' accessDateValue and #...#, with an empty value becoming Null, while SQL
                        ' Server values are sent quoted.
                        If typen = "Access" Then
                            strFaktumDatum = "#" & accessDateValue(toSQLstr(nodeContent(rs2("str_data"), "str_invoice_date", ""))) & "#"
                            If strFaktumDatum = "" Or strFaktumDatum = "##" Then strFaktumDatum = "Null"
                            strForfallodatum = "#" & accessDateValue(toSQLstr(nodeContent(rs2("str_data"), "str_due_date", ""))) & "#"
                            If strForfallodatum = "" Or strForfallodatum = "##" Then strForfallodatum = "Null"
                        Else
                            strFaktumDatum = "'" & toSQLstr(nodeContent(rs2("str_data"), "str_invoice_date", "")) & "'"
                            If strFaktumDatum = "" Then strFaktumDatum = "null"
                            strForfallodatum = "'" & toSQLstr(nodeContent(rs2("str_data"), "str_due_date", "")) & "'"
                            If strForfallodatum = "" Then strForfallodatum = "null"
                        End If

                        ' The total is made non-negative first, and the sign then comes only from
                        ' str_type_of_invoice. So "-1200" and "1200" both give 1200, or -1200 when
                        ' the type is "K". A dec_total that cannot be converted makes CDec throw,
                        ' which fails the entry through the outer handler.
                        Dim amount As Decimal = Math.Abs(CDec(nodeContent(rs2("str_data"), "dec_total", "")))

                        If CStr(nodeContent(rs2("str_data"), "str_type_of_invoice", "")) = "K" Then 'credit
                            amount = -1 * amount
                        End If

                        ' Fixed default date in both syntaxes. In the insert it fills
                        ' LastBetDatum, VerDatum and AttestVerDatum.
                        Dim defaultdatevalueACC = "#1900-01-01#"
                        Dim defaultdatevalueSQL = "'1900-01-01'"

                        Dim strStarttdatum As String = IIf(typen = "Access", defaultdatevalueACC, defaultdatevalueSQL)
                        Dim strSlutdatumn As String = IIf(typen = "Access", defaultdatevalueACC, defaultdatevalueSQL)

                        Dim defaultfordelningar As String = IIf(typen = "Access", defaultdatevalueACC, defaultdatevalueSQL)

                        Select Case conn4action
                            Case 0 'insert
                                ' The next LevFakt Id is max(Id) plus one, or 1 when the table is
                                ' empty, since invoiceid starts at 1.
                                Dim cmd4 As New OleDb.OleDbCommand("select max(Id) as maxid from LevFakt", connbl)
                                Dim dr4 As OleDb.OleDbDataReader = cmd4.ExecuteReader
                                If dr4.Read Then
                                    If Not IsDBNull(dr4("maxid")) Then invoiceid = dr4("maxid") + 1
                                End If
                                dr4.Close()

                                'Hämta nästa löpnummer för transaktionen
                                cmd4 = New OleDb.OleDbCommand("select Par_long from Ftgpar where Id = 'L001'", connbl)
                                ' posid receives L001 before its increment and becomes LopNr. For
                                ' example, L001 = 300 gives LopNr 300 and leaves the counter at
                                ' 301. 300 is later written to supplierinvoice.int_documentno and
                                ' prefixed to each SubTr text.
                                dr4 = cmd4.ExecuteReader
                                If dr4.Read Then posid = dr4("Par_long")
                                dr4.Close()

                                'Uppdatera númerot i systemparametern
                                cmd4 = New OleDb.OleDbCommand("update Ftgpar set Par_long = Par_long + 1 where Id = 'L001'", connbl)
                                cmd4.ExecuteNonQuery()

                                ' The amount goes into both BeloppVal and BeloppSek with no
                                ' currency conversion. Attesterad is 1 when int_status is "3" or
                                ' levfaktura_ny is set. When d1 passes the threshold, two matching
                                ' IIf calls append the PausaUppdatering column and its value 0;
                                ' they must change together, or the column and value lists fall
                                ' out of step.
                                strSQL = "insert into LevFakt (" & vbNewLine &
                                    "Id, " & vbNewLine &
                                    "LevId, " & vbNewLine &
                                    "FaktDatum, " & vbNewLine &
                                    "FfDatum, " & vbNewLine &
                                    "BeloppVal, " & vbNewLine &
                                    "BeloppSek, " & vbNewLine &
                                    "BetaltVal, " & vbNewLine &
                                    "BetaltSek, " & vbNewLine &
                                    "Valuta, " & vbNewLine &
                                    "Attestkod, " & vbNewLine &
                                    "BetSparr, " & vbNewLine &
                                    "[User], " & vbNewLine &
                                    "Attesterad, " & vbNewLine &
                                    "Betald, " & vbNewLine &
                                    "Uppdaterad, " & vbNewLine &
                                    "LastBetDatum, " & vbNewLine &
                                    "ExternBevakning, " & vbNewLine &
                                    "LopNr, " & vbNewLine &
                                    "FaktNr, " & vbNewLine &
                                    "Kst, " & vbNewLine &
                                    "Kb, " & vbNewLine &
                                    "VerSerie, " & vbNewLine &
                                    "VerNo, " & vbNewLine &
                                    "VerDatum, " & vbNewLine &
                                    "JournalNo, " & vbNewLine &
                                    "BetalTyp, " & vbNewLine &
                                    "AttestVerSerie, " & vbNewLine &
                                    "AttestVerNo, " & vbNewLine &
                                    "AttestVerDatum, " & vbNewLine &
                                    "AttestJournalNo, " & vbNewLine &
                                    "AttestkonteringGjord, " & vbNewLine &
                                    "VerTrId, " & vbNewLine &
                                    "Kommentar, " & vbNewLine &
                                    "Pt " & vbNewLine &
                               IIf(d1 >= "2017.2", ", PausaUppdatering", "") & ") values (" & vbNewLine &
                                    "" & invoiceid & ", " & vbNewLine &
                                    "'" & toSQLstr(Left(Trim(nodeContent(rs2("str_data"), "str_supplier_number", "")), 8)) & "', " & vbNewLine &
                                    "" & strFaktumDatum & ", " & vbNewLine &
                                    "" & strForfallodatum & ", " & vbNewLine &
                                    "" & toSQLdec(amount) & ", " & vbNewLine &
                                    "" & toSQLdec(amount) & ", " & vbNewLine &
                                    "0, " & vbNewLine &
                                    "0, " & vbNewLine &
                                    "'" & toSQLstr(Left(nodeContent(rs2("str_data"), "str_currency_code", ""), 3)) & "', " & vbNewLine &
                                    "'', " & vbNewLine &
                                    "0, " & vbNewLine &
                                    "'" & toSQLstr(fakturanummer) & "', " & vbNewLine &
                                    "" & inlineIf(nodeContent(rs2("str_data"), "int_status", vbNullChar) = "3" Or levfaktura_ny, "1", "0") & ", " & vbNewLine &
                                    "0, " & vbNewLine &
                                    "0, " & vbNewLine &
                                    "" & strStarttdatum & ", " & vbNewLine &
                                    "0, " & vbNewLine &
                                    "" & posid & ", " & vbNewLine &
                                    "'" & toSQLstr(Left(Trim(invoicenumber), 30)) & "', " & vbNewLine &
                                    "'" & toSQLstr(Left(kst, 6)) & "', " & vbNewLine &
                                    "'" & toSQLstr(Left(kb, 6)) & "', " & vbNewLine &
                                    "'', " & vbNewLine &
                                    "0, " & vbNewLine &
                                    "" & strSlutdatumn & ", " & vbNewLine &
                                    "0, " & vbNewLine &
                                    "0, " & vbNewLine &
                                    "'', " & vbNewLine &
                                    "0, " & vbNewLine &
                                    "" & defaultfordelningar & ", " & vbNewLine &
                                    "0, " & vbNewLine &
                                    "0, " & vbNewLine &
                                    "0, " & vbNewLine &
                                    "'', " & vbNewLine &
                                    "'' " & vbNewLine &
                                     IIf(d1 >= "2017.2", ", 0", "") &
                                    ")"

                                strdata = strdata & strSQL

                                cmd = New OleDb.OleDbCommand(strSQL, connbl)
                                cmd.ExecuteNonQuery()

                            Case 1 ' Change
                                ' For a change, str_updateid holds the LopNr. It becomes posid for
                                ' the SubTr texts and the write-back, and the LevFakt Id is looked
                                ' up from it so the update and the account rows use the existing
                                ' header.
                                posid = rs2("str_updateid")
                                Dim cmd14 As New OleDb.OleDbCommand("select Id from LevFakt where LopNr = " & toSQLint(posid), connbl)
                                Dim dr14 As OleDb.OleDbDataReader = cmd14.ExecuteReader
                                If dr14.Read Then invoiceid = dr14("Id")
                                dr14.Close()

                                ' Status "4" skips both this header update and the row inserts
                                ' below, but the entry still reaches the write-back.
                                If nodeContent(rs2("str_data"), "int_status", vbNullChar) <> "4" Then
                                    ' Here the sign is applied by putting a minus before the
                                    ' formatted dec_total text for type "K". Attesterad depends
                                    ' only on int_status being "3", not on levfaktura_ny. [User],
                                    ' LopNr and the other insert-only columns keep their stored
                                    ' values.
                                    strSQL = "update LevFakt set " & vbNewLine &
                                        "LevId = '" & toSQLstr(Left(nodeContent(Trim(rs2("str_data")), "str_supplier_number", ""), 8)) & "', " & vbNewLine &
                                        "FaktNr = '" & toSQLstr(Left(Trim(invoicenumber), 30)) & "', " & vbNewLine &
                                        "FaktDatum = " & strFaktumDatum & ", " & vbNewLine &
                                        "FfDatum = " & strForfallodatum & ", " & vbNewLine &
                                        "Valuta = '" & toSQLstr(Left(nodeContent(rs2("str_data"), "str_currency_code", ""), 3)) & "', " & vbNewLine &
                                        "BeloppSek = " & inlineIf(nodeContent(rs2("str_data"), "str_type_of_invoice", "") = "K", "-", "") & toSQLdec(nodeContent(rs2("str_data"), "dec_total", "")) & ", " & vbNewLine
                                    strSQL = strSQL & "BeloppVal = " & inlineIf(nodeContent(rs2("str_data"), "str_type_of_invoice", "") = "K", "-", "") & toSQLdec(nodeContent(rs2("str_data"), "dec_total", "")) & ", " & vbNewLine
                                    strSQL = strSQL & "Attesterad = " & inlineIf(nodeContent(rs2("str_data"), "int_status", "") = "3", "1", "0") & ", " & vbNewLine &
                                        "Kst = '" & toSQLstr(Left(kst, 6)) & "', " & vbNewLine &
                                        "Kb = '" & toSQLstr(Left(kb, 6)) & "' " & vbNewLine &
                                        "where Id = " & invoiceid
                                    strdata = strdata & strSQL

                                    cmd = New OleDb.OleDbCommand(strSQL, connbl)
                                    cmd.ExecuteNonQuery()
                                End If

                        End Select

                        'Lägg till poster
                        If nodeContent(rs2("str_data"), "int_status", vbNullChar) <> "4" Then
                            ' conad_sya fills PeriodiseringStartDate: Null for Access, and the
                            ' fixed default date as quoted text for SQL Server.
                            Dim countRows = occurrences(rs2("str_data"), "<row>")
                            Dim conad_sya = IIf(typen = "Access", "null", "'1900-01-01'")
                            For i = 0 To countRows - 1

                                ' A row is booked when its own int_insertspcs is "1". When the
                                ' header status is "3" or levfaktura_ny is set, every row is
                                ' booked.
                                If nodeContent(rs2("str_data"), "row[" & i & "]/int_insertspcs", "") = "1" Or nodeContent(rs2("str_data"), "int_status", vbNullChar) = "3" Or levfaktura_ny Then
                                    Dim belopp = nodeContent(rs2("str_data"), "row[" & i & "]/dec_amount", "0")
                                    Dim projectnummer = nodeContent(rs2("str_data"), "row[" & i & "]/str_project", "")

                                    ' The row's profit centre replaces the header value in the
                                    ' chosen dimension, so a row without one writes an empty value
                                    ' rather than inheriting the header's.
                                    If egendefineraddimention = "profitcenter" Then
                                        kst = nodeContent(rs2("str_data"), "row[" & i & "]/str_profit_centre", "")
                                    Else
                                        kb = nodeContent(rs2("str_data"), "row[" & i & "]/str_profit_centre", "")
                                    End If

                                    ' BatchId links each account row to the LevFakt Id. Line is
                                    ' the row index plus one, so it keeps gaps where rows are
                                    ' skipped. Text is "[", posid, "] " and the trimmed supplier
                                    ' name, cut to 40 characters, such as "[300] Xyz". Belopp
                                    ' takes dec_amount as given, with no sign change for credit
                                    ' invoices. Lock comes from int_locked through Val, so
                                    ' non-numeric text becomes 0, and Ursprung is 'L'.
                                    strSQL = "insert into SubTr (" & vbNewLine &
                                        "Id, " & vbNewLine &
                                        "BatchId, " & vbNewLine &
                                        "Kto, " & vbNewLine &
                                        "Kst, " & vbNewLine &
                                        "Kb, " & vbNewLine &
                                        "Belopp, " & vbNewLine &
                                        "Antal, " & vbNewLine &
                                        "[Text], " & vbNewLine &
                                        "Upd, " & vbNewLine &
                                        "Ursprung, " & vbNewLine &
                                        "Lock, " & vbNewLine &
                                        "BokOrderId, " & vbNewLine &
                                        "KeepTrans, " & vbNewLine &
                                        "Line, " & vbNewLine &
                                        "Extra, " & vbNewLine &
                                        "PeriodiseringKto, " & vbNewLine &
                                        "PeriodiseringBelopp, " & vbNewLine &
                                        "PeriodiseringMonths, " & vbNewLine &
                                        "PeriodiseringStartDate, " & vbNewLine &
                                        "PeriodiseringText, " & vbNewLine &
                                        "PeriodiseringKst, " & vbNewLine &
                                        "PeriodiseringKb, " & vbNewLine &
                                        "PeriodiseringPt, " & vbNewLine &
                                        "SortId, " & vbNewLine &
                                        "Pt " & vbNewLine &
                                        ") values (" & vbNewLine &
                                        "0, " & vbNewLine &
                                        "" & invoiceid & ", " & vbNewLine &
                                        "'" & toSQLstr(nodeContent(rs2("str_data"), "row[" & i & "]/str_account_number", "")) & "', " & vbNewLine &
                                        "'" & toSQLstr(Left(kst, 6)) & "', " & vbNewLine &
                                        "'" & toSQLstr(Left(kb, 6)) & "', " & vbNewLine &
                                        "" & toSQLdec(belopp) & ", " & vbNewLine &
                                        "0, " & vbNewLine &
                                        "'" & toSQLstr(Left("[" & posid & "] " & Trim(nodeContent(rs2("str_data"), "str_supplier_name", "")), 40)) & "', " & vbNewLine &
                                        "0, " & vbNewLine &
                                        "'L', " & vbNewLine &
                                        "" & CInt(Val(nodeContent(rs2("str_data"), "row[" & i & "]/int_locked", "0"))) & ", " & vbNewLine &
                                        "0, " & vbNewLine &
                                        "0, " & vbNewLine &
                                        "" & (i + 1) & ", " & vbNewLine &
                                        "'', " & vbNewLine &
                                        "'', " & vbNewLine &
                                        "0, " & vbNewLine &
                                        "0, " & vbNewLine &
                                        "" & conad_sya & ", " & vbNewLine &
                                        "'', " & vbNewLine &
                                        "'', " & vbNewLine &
                                        "'', " & vbNewLine &
                                        "'', " & vbNewLine &
                                        "0, " & vbNewLine &
                                        "'" & toSQLstr(projectnummer) & "' " & vbNewLine &
                                        ")"

                                    ' Separates account-row statements in the debug text, as for
                                    ' order lines.
                                    strdata = strdata & vbNewLine & vbNewLine & strSQL

                                    cmd = New OleDb.OleDbCommand(strSQL, connbl)
                                    cmd.ExecuteNonQuery()
                                End If
                            Next
                        End If
                    End If
            End Select

            'sätter ben numraet på respektive document
            If Not IsDBNull(rs2("int_writebackid")) Then

                ' Writes the document number back to the source record identified by
                ' int_writebackid. Only object types 2 and 3 have a target here; for a customer,
                ' the new Id was already stored in external_sync.
                Select Case rs2("int_objecttype")
                    Case 2 'preinvoice
                        ' preinvoice.int_documentno gets posid, the F001 invoice number, and any
                        ' earlier export error is cleared.
                        log("Setting invoice number " & posid & " on preinvoice with id " & rs2("int_writebackid"))

                        query = New System.Data.SqlClient.SqlCommand("update preinvoice set int_documentno = " & posid & ", str_exporterror = '' where id = " & rs2("int_writebackid"), conn3)
                        query.ExecuteNonQuery()


                    Case 3 'invoice
                        log("Setting document number " & posid & ", empty error on supplierinvoice with id " & rs2("int_writebackid"))

                        ' The supplier invoice's error is cleared and int_documentno is set to
                        ' posid. When the exported status is "3", int_status is also set to 3;
                        ' otherwise the stored status is left as it was.
                        If nodeContent(rs2("str_data"), "int_status", vbNullChar) = "3" Then
                            query = New System.Data.SqlClient.SqlCommand("update supplierinvoice set int_status = " & 3 & ", int_documentno = " & posid & ", str_exporterror = '' where id = " & rs2("int_writebackid"), conn3)
                        Else
                            query = New System.Data.SqlClient.SqlCommand("update supplierinvoice set int_documentno = " & posid & ", str_exporterror = '' where id = " & rs2("int_writebackid"), conn3)
                        End If
                        query.ExecuteNonQuery()


                End Select

            End If

            ' The target connection is closed before external_sync is marked, so the completion
            ' update uses only conn3.
            closeblconnection(connbl)

            ' Marking completion is the last step. If it or anything earlier throws, the handler
            ' below records the error instead, and this method leaves time_completed unset.
            log("Completed processing external_sync.id: " & id)

            ' time_completed comes from the SQL Server getdate() function, and the row is keyed by
            ' id.
            Dim sSQL = "update external_sync set time_completed = getdate(), str_debugdata = '" & toSQLstr(strdata) & "' where id = " & id
            query = New SqlClient.SqlCommand(sSQL, conn3)
            query.ExecuteNonQuery()

            If sync_debug Then log("Completed processEntry")

        Catch ex As Exception
            ' Err.Description holds the caught exception's message here. For wrapped SQL failures
            ' it starts with "ERROR sql:" followed by the statement.
            log("Aborted processing external_sync.id: " & id)
            log(ex.ToString)
            Try
                ' Error recording runs in its own Try, so a failure while writing the error is
                ' only logged.
                Dim sSQL = "" &
                    "update external_sync set " &
                    "str_error = '" & toSQLstr(Err.Description) & "'" &
                    ", str_debugdata = '" & toSQLstr(strdata) & "'" &
                    " where id = " & id
                query = New SqlClient.SqlCommand(sSQL, conn3)
                query.ExecuteNonQuery()

                If Not IsDBNull(rs2("int_writebackid")) And rs2("int_objecttype") = 2 Then
                    log("Setting exporterror on preinvoice with id " & rs2("int_writebackid"))
                    ' The message is cut to 255 characters before it is stored in str_exporterror.
                    query = New System.Data.SqlClient.SqlCommand("update preinvoice set str_exporterror = '" & toSQLstr(Left(Err.Description, 255)) & "' where id = " & rs2("int_writebackid"), conn3)
                    query.ExecuteNonQuery()
                End If
                If Not IsDBNull(rs2("int_writebackid")) And rs2("int_objecttype") = 3 Then
                    log("Setting exporterror and status on supplierinvoice with id " & rs2("int_writebackid"))
                    ' A CASE rolls the status back: 2 without a document number becomes 1, 3
                    ' becomes 6, and anything else is kept. For example, a row at status 2 whose
                    ' int_documentno is null or 0 goes to 1, while status 2 with a number stays 2.
                    query = New System.Data.SqlClient.SqlCommand("update supplierinvoice set str_exporterror = '" & toSQLstr(Left(Err.Description, 255)) & "', int_status = (case when int_status = " & 2 & " and isnull(int_documentno, 0) = 0 then " & 1 & " when int_status = " & 3 & " then " & 6 & " else int_status end) where id = " & rs2("int_writebackid"), conn3)
                    query.ExecuteNonQuery()
                End If
            Catch ex2 As Exception
                log(ex2.ToString)
            End Try
        End Try

    End Sub

    ''' <summary>
    ''' Guards the Access #...# literals: a value containing '#' would end the literal early, so it
    ''' is rejected with an exception that fails the whole entry through the outer handler. Nothing
    ''' and all other text are returned unchanged, so an empty value produces "##", which callers
    ''' then turn into Null.
    ''' </summary>
    Private Function accessDateValue(value As String) As String
        If value IsNot Nothing AndAlso value.Contains("#") Then
            Throw New Exception("Ogiltigt datum: " & value)
        End If
        Return value
    End Function

End Module
