' Loads a supplier's invoice OCR texts and stored field values from the supplierinvoice table,
' marks where each field value appears in the text, and writes n-gram training features back to
' the database. Run sets the path: LoadData fills the shared ids, texts and targets collections,
' ApplyDomainKnowledge rewrites texts in place using domainDataDict, and ProcessOCRData reads the
' result. ProcessOCRData upper-cases and tokenizes each text, builds spelling variants of every
' field with Diversify, tags them with TagOCR and FuzzyFind, and turns tri-grams and penta-grams
' into templates with Analyze. All database work goes through the shared conn, which each method
' opens and closes itself, so calling one method while another holds it open would fail on the
' second Open. CreateTrainingAndTestData separately splits already processed invoices into the
' training and test collections.
Imports System.Xml.Serialization
Imports System.IO
Imports System.Text.RegularExpressions

Public Class Data_Old
    ''' <summary>
    ''' When True, LoadData selects every eligible invoice of the supplier instead of only
    ''' unprocessed ones. ProcessOCRData then first deletes that supplier's supplierinvoice_gram
    ''' rows, so they are rebuilt rather than updated.
    ''' </summary>
    Public reprocess As Boolean
    ''' <summary>
    ''' Invoice ids in the order LoadData read them; texts and targets use the same ids as keys.
    ''' </summary>
    Public ids As ArrayList
    ''' <summary>
    ''' OCR text per invoice id. LoadData fills it with underscores turned into spaces,
    ''' ApplyDomainKnowledge overwrites entries in place, and ProcessOCRData reads the result.
    ''' </summary>
    Public texts As Dictionary(Of Integer, String)
    ''' <summary>
    ''' Per invoice id, the stored value of each of the twelve fields named in header, all as
    ''' strings, with NULL columns as empty strings. Diversify looks up every header key here, so
    ''' each inner dictionary must hold all twelve.
    ''' </summary>
    Public targets As Dictionary(Of Integer, Dictionary(Of String, String))
    ''' <summary>
    ''' Filled by CreateTrainingAndTestData; the constructor replaces these four initial
    ''' dictionaries with fresh empty ones.
    ''' </summary>
    Public texts_Training As New Dictionary(Of Integer, String)
    Public targets_Training As New Dictionary(Of Integer, Dictionary(Of String, String))
    Public texts_Test As New Dictionary(Of Integer, String)
    Public targets_Test As New Dictionary(Of Integer, Dictionary(Of String, String))
    ''' <summary>
    ''' Defaults to False and the constructor does not change it. When set, the cleared flags make
    ''' every invoice pass the unprocessed-only query that LoadData runs next.
    ''' </summary>
    Public reprocessOcr As Boolean = False  ' reset the training flag on all supplier invoices

    ''' <summary>
    ''' Maps a replacement text (key) to a known phrase (value) that ApplyDomainKnowledge searches
    ''' for in each OCR text. The constructor leaves it Nothing, so it must be assigned before Run,
    ''' or the ordering query in ApplyDomainKnowledge throws.
    ''' </summary>
    Public domainDataDict As Dictionary(Of String, String)

    ''' <summary>
    ''' Sets up empty collections and a new SqlConnection from dsn; no query runs until Run or
    ''' CreateTrainingAndTestData is called.
    ''' </summary>
    Sub New(reprocessArg As Boolean)

        texts_Training = New Dictionary(Of Integer, String)()
        texts_Test = New Dictionary(Of Integer, String)()
        targets_Training = New Dictionary(Of Integer, Dictionary(Of String, String))()
        targets_Test = New Dictionary(Of Integer, Dictionary(Of String, String))()

        conn = New SqlClient.SqlConnection(dsn)

        reprocess = reprocessArg
        ids = New ArrayList()
        texts = New Dictionary(Of Integer, String)()
        targets = New Dictionary(Of Integer, Dictionary(Of String, String))()
    End Sub

    ''' <summary>
    ''' LoadData applies this to each raw str_ocrdata value, so underscores become word gaps for the
    ''' later whitespace-based tokenizing and tagging. CreateTrainingAndTestData stores str_ocrdata
    ''' without this step.
    ''' </summary>
    Public Shared Function preProcessOCRData(ocr As String)
        ocr = Replace(ocr, "_", " ")
        Return ocr
    End Function

    ''' <summary>
    ''' Lists the twelve invoice fields, each with a type tag and a pattern. Diversify walks this
    ''' dictionary and reads only the type tag at index 0: decimal, date and invoiceNumber get their
    ''' own variant handling, and any other tag keeps the value as it is. Its keys also decide which
    ''' entries every targets dictionary must contain.
    ''' </summary>
    Private header As Dictionary(Of String, String()) = New Dictionary(Of String, String())() From {
{"str_type_of_invoice", New String() {"string", ".+"}},
{"str_supplier_number", New String() {"string", ".+"}},
{"str_supplier_name", New String() {"string", ".+"}},
{"str_customer_number", New String() {"string", ".+"}},
{"str_invoice_number", New String() {"invoiceNumber", ".+"}},
{"str_organisation_number", New String() {"string", ".+"}},
{"str_profit_centre", New String() {"string", ".+"}},
{"int_constructionvat", New String() {"integer", ".+"}},
{"dec_total", New String() {"decimal", ".+"}},
{"dec_vat_amount", New String() {"decimal", ".+"}},
{"str_invoice_date", New String() {"date", "^\d{4}-\d{2}-\d{2}$"}},
{"str_due_date", New String() {"date", "^\d{4}-\d{2}-\d{2}$"}}
}

    ''' <summary>
    ''' The steps must run in this order: ApplyDomainKnowledge works on the texts LoadData just
    ''' read, and ProcessOCRData reads the rewritten texts and targets. Results go to the database,
    ''' so the return value is always an empty string. A second Run on the same instance that
    ''' selects an id already loaded makes Dictionary.Add throw.
    ''' </summary>
    Function Run(strsupplierNumbr As String) As String
        LoadData(strsupplierNumbr)
        ApplyDomainKnowledge()
        ProcessOCRData(strsupplierNumbr)

        Return String.Empty
    End Function

    ''' <summary>
    ''' Reads the supplier's invoices whose int_status is 2, 3, 5 or 6 and that are not excluded
    ''' from training, and adds each row to ids, texts and targets under its id. Without reprocess,
    ''' rows already marked with int_processed_for_training = 1 are left out, so a normal run
    ''' handles only new invoices; ProcessOCRData sets that flag afterwards.
    ''' </summary>
    Private Sub LoadData(strsupplierNumbr As String)

        ' Runs before the SELECT so the cleared flags are already visible to the unprocessed-only
        ' query below.
        If reprocessOcr Then
            conn.Open()

            Dim sqlUpdateSupplierInvoice = "UPDATE supplierinvoice SET int_processed_for_training = NULL"

            Dim cmd = New SqlClient.SqlCommand(sqlUpdateSupplierInvoice, conn)
            cmd.ExecuteNonQuery()

            conn.Close()
        End If

        Dim sql As String

        If reprocess Then
            sql = "SELECT id, str_ocrdata, str_type_of_invoice, str_supplier_number, str_supplier_name, " +
                  "str_customer_number, str_invoice_number, str_organisation_number, str_profit_centre, " +
                  "int_constructionvat, dec_total, dec_vat_amount, str_invoice_date, str_due_date FROM " +
                  "supplierinvoice WITH (nolock) WHERE str_supplier_number = '" & toSQLstr(strsupplierNumbr) & "' " +
                  "AND int_status in (2, 3, 5, 6) AND int_exclude_for_training = 0"
        Else
            sql = "SELECT id, str_ocrdata, str_type_of_invoice, str_supplier_number, str_supplier_name, " +
                  "str_customer_number, str_invoice_number, str_organisation_number, str_profit_centre, " +
                  "int_constructionvat, dec_total, dec_vat_amount, str_invoice_date, str_due_date FROM supplierinvoice WITH (nolock) " +
                  "WHERE (int_processed_for_training IS NULL OR int_processed_for_training = 0) AND str_supplier_number = '" & toSQLstr(strsupplierNumbr) & "' " +
                  "AND int_status in (2, 3, 5, 6) AND int_exclude_for_training = 0"
        End If

        conn.Open()
        Try
        Dim cmd2 = New SqlClient.SqlCommand(sql, conn)
        Dim reader = cmd2.ExecuteReader()

        While reader.Read()
            ids.Add(reader("id"))
            texts.Add(reader("id"), preProcessOCRData(reader("str_ocrdata")))
            ' Every column is turned into a string with ToString, so a NULL value becomes an empty
            ' string, which Diversify then handles like any other value.
            targets.Add(reader("id"), New Dictionary(Of String, String) From {
                            {"str_type_of_invoice", reader("str_type_of_invoice").ToString()},
                            {"str_supplier_number", reader("str_supplier_number").ToString()},
                            {"str_supplier_name", reader("str_supplier_name").ToString()},
                            {"str_customer_number", reader("str_customer_number").ToString()},
                            {"str_invoice_number", reader("str_invoice_number").ToString()},
                            {"str_organisation_number", reader("str_organisation_number").ToString()},
                            {"str_profit_centre", reader("str_profit_centre").ToString()},
                            {"int_constructionvat", reader("int_constructionvat").ToString()},
                            {"dec_total", reader("dec_total").ToString()},
                            {"dec_vat_amount", reader("dec_vat_amount").ToString()},
                            {"str_invoice_date", reader("str_invoice_date").ToString()},
                            {"str_due_date", reader("str_due_date").ToString()}
                        }
   )
        End While

        reader.Close()

        Finally
            ' Closing in Finally releases the shared conn even when a read fails, so the next
            ' method's conn.Open does not meet an already open connection.
            conn.Close()
        End Try

    End Sub

    ''' <summary>
    ''' For each text and each domainDataDict entry, turns the entry's value into a tolerant regular
    ''' expression and replaces every match with the entry's key. Longer values are tried first, so
    ''' a long phrase is replaced before a shorter phrase contained in it can alter it.
    ''' </summary>
    Private Sub ApplyDomainKnowledge()
        Dim cleanedKnowledge = From item In domainDataDict
                               Order By item.Value.Length Descending

        ' Enumerates a copy so that assigning texts(kv.Key) below does not change the dictionary
        ' being enumerated.
        Dim textsCopy = New Dictionary(Of Integer, String)
        For Each kv In texts
            textsCopy.Add(kv.Key, kv.Value)
        Next

        For Each kv In textsCopy
            For Each di As KeyValuePair(Of String, String) In cleanedKnowledge
                Dim diPattern = Regex.Replace(di.Value, "\s*", "")
                Dim diPartArray(diPattern.Length - 1) As String

                Dim diPart As String

                For i = 0 To diPattern.Length - 1
                    Select Case diPattern(i)
                        Case "1"
                            diPart = "[1|l|I]"
                        Case "l"
                            diPart = "[1|l|I]"
                        Case "5"
                            diPart = "[5|S]"
                        Case "S"
                            diPart = "[5|S]"
                        Case "0"
                            diPart = "[0|O|o]"
                        Case "O"
                            diPart = "[0|O|o]"
                        Case "o"
                            diPart = "[0|O|o]"
                        Case Else
                            diPart = Regex.Escape(diPattern(i).ToString())
                    End Select

                    diPartArray(i) = diPart
                Next

                Dim diSearchString = Join(diPartArray, "\s*")

                Try
                    ' IgnoreCase lets letters in the value match the text in either case; the
                    ' IsMatch check only avoids calling Replace when nothing matches.
                    If (Regex.IsMatch(texts(kv.Key), diSearchString, RegexOptions.IgnoreCase)) Then
                        texts(kv.Key) = Regex.Replace(texts(kv.Key), diSearchString, di.Key, RegexOptions.IgnoreCase)
                    End If
                Catch ex As ArgumentNullException
                    ' Only ArgumentNullException is caught and logged, after which the loop
                    ' continues with the next entry; any other exception leaves this method and
                    ' Run.
                    log("ERROR - Diversifier " + ex.Message + ": IsMatch(" + texts(kv.Key).ToString() + ", " + diSearchString + ", RegexOption.IgnoreCase)")
                End Try

            Next

        Next

    End Sub

    ''' <summary>
    ''' Holds the shared connection open for the whole call: reads supplier master data, optionally
    ''' deletes old gram rows, then for each text writes debug and tagged OCR data, tokenizes it and
    ''' builds tri-gram and penta-gram templates. Finally it upserts one supplierinvoice_gram row
    ''' per invoice and field for each gram size and marks the invoice processed. Most database
    ''' errors are logged and skipped so one failed statement does not stop the batch; exceptions
    ''' from Diversify, Tokenize or the n-gram steps are not caught and end the call, with Finally
    ''' still closing conn.
    ''' </summary>
    Public Sub ProcessOCRData(strsupplierNumbr As String)

        Console.WriteLine("ProcessOCRData")

        ' Process data, tokenize and store in DB
        conn.Open()
        Try
        Dim resultsOcrData As Object

        '   Get supplier info
        Dim fieldListSupplierInfo As List(Of String) = New List(Of String) _
        From {
            "str_organisation_number",
    "str_bgiro",
    "str_pgiro",
    "str_telephone",
    "str_telephone2",
    "str_name",
    "str_mailing_address",
    "str_zipcode",
    "str_city",
    "str_mailing_address2",
    "str_www",
    "str_email"
           }

        ' Receives the non-NULL columns named in fieldListSupplierInfo from the first
        ' imported_supplier row whose str_number equals the supplier number; a supplier with no
        ' such row leaves it empty.
        Dim suppliers_by_supplier_number_master As Dictionary(Of String, String) = New Dictionary(Of String, String)
        Dim sqlSupplierInfo As String = "select top 1 * from imported_supplier where str_number = @supplierNumber"
        resultsOcrData = Nothing

        ' Get supplierInfo

        Try
            Dim cmdSupplierInfo = New SqlClient.SqlCommand(sqlSupplierInfo, conn)
            ' A Nothing supplier number is sent as an empty string, so the parameter always
            ' carries a value.
            cmdSupplierInfo.Parameters.AddWithValue("@supplierNumber", If(strsupplierNumbr, String.Empty))
            resultsOcrData = cmdSupplierInfo.ExecuteReader
            While resultsOcrData.Read
                For Each itemRow In fieldListSupplierInfo
                    If Not IsDBNull(resultsOcrData(itemRow)) Then
                        suppliers_by_supplier_number_master.Add(itemRow, CType(resultsOcrData(itemRow), String))
                    End If
                Next
            End While
            resultsOcrData.Close()
        Catch ex As Exception
            ' A failure here is only logged; the method carries on without the supplier data.
            log("Error ProcessOCRData - resultSupplierInfo: " + ex.Message)
            log("SQL: " + sqlSupplierInfo)
        End Try

        '   Remove the gramdata
        If reprocess Then
            ' Removes this supplier's gram rows before they are written again.
            Dim cmdDeleteGrams = New SqlClient.SqlCommand("DELETE FROM supplierinvoice_gram WHERE str_supplier_number = @supplierNumber", conn)
            cmdDeleteGrams.Parameters.AddWithValue("@supplierNumber", If(strsupplierNumbr, String.Empty))
            cmdDeleteGrams.ExecuteNonQuery()
        End If

        ' tokenization keeps each invoice's token list so the save loops can serialize it later;
        ' trigrams and penta_grams keep the gram lists per invoice.
        Dim tokenization As New Dictionary(Of Integer, List(Of String))
        Dim trigrams As New Dictionary(Of Integer, List(Of String()))
        Dim penta_grams As New Dictionary(Of Integer, List(Of String()))

        ' Nested as supplier number, then invoice id, then field name, then the field's first
        ' variant, then the list of template grams. typeOfInvoice holds the tri-gram results and
        ' typeOfInvoiceNgram the penta-gram results.
        Dim typeOfInvoice As New Dictionary(Of String, Dictionary(Of Integer, Dictionary(Of String, Dictionary(Of String, List(Of String())))))
        Dim typeOfInvoiceNgram As New Dictionary(Of String, Dictionary(Of Integer, Dictionary(Of String, Dictionary(Of String, List(Of String())))))
        Dim taggedInvoices As New Dictionary(Of Integer, String)

        For Each kv In texts ' tagged ocrdata for each invoice
            '   write transposed ocr data to the debug data of supplierInvoice
            Try
                ' Appends the text as it stands after ApplyDomainKnowledge, before PreProcess, to
                ' str_debug_data behind a CR LF and a label.
                Dim sql_update_debugg_data As String = "Update supplierinvoice set str_debug_data = str_debug_data + char(13) + char(10) + 'Transposed ocr data: ' + char(13) + char(10) + '" & toSQLstr(kv.Value) & "' where id = " & toSQLint(kv.Key)
                Dim cmd = New SqlClient.SqlCommand(sql_update_debugg_data, conn).ExecuteNonQuery
            Catch ex As Exception
                log("Error ProcessOCRData - sqlUpdateDebuggData: " + ex.Message)
            End Try

            ' Progress output: one dot per invoice.
            Console.Write(".")
            Dim id = kv.Key
            Dim ocr = kv.Value
            Dim tokens = New List(Of String)
            ' type is the invoice's stored supplier number, not str_type_of_invoice, and becomes
            ' the outer key of both result dictionaries.
            Dim type As String = targets(id)("str_supplier_number")

            ' From here on the text is upper-case, and Analyze compares tokens exactly, so only
            ' variants written in upper case or without letters can equal a token.
            ocr = PreProcess(ocr)

            ' diversify_field maps each header field to its spelling variants; TagOCR and both
            ' Analyze calls use this same map.
            Dim diversify_field As Dictionary(Of String, String()) = Diversify(targets(id))

            Dim tagged_supplier_invoice_field As String = TagOCR(ocr, diversify_field)

            taggedInvoices.Add(id, tagged_supplier_invoice_field)

            '   write tagged ocrdata to supplierInvoice DB
            Try
                Dim sql_update = "UPDATE supplierinvoice SET str_tagged_ocrdata=@taggedOcrData WHERE id=@invId"
                Dim cmd = New SqlClient.SqlCommand(sql_update, conn)
                cmd.Parameters.AddWithValue("@taggedOcrData", tagged_supplier_invoice_field)
                cmd.Parameters.AddWithValue("@invId", id)
                cmd.ExecuteNonQuery()
            Catch ex As Exception
                log("Error ProcessOCRData - update str_tagged_ocrdata: " + ex.Message)
            End Try
            '-----------------------------------------------------------------

            tokens = Tokenize(ocr)

            '   N-grams tri-grams och penta-grams

            Dim triGramList = TriGram(tokens.ToArray())
            ' Grams of five consecutive tokens (n 5, step 1). Like TriGram, it returns an empty
            ' list when there are fewer tokens than one gram needs, and Analyze then finds
            ' nothing.
            Dim penta_gram = NGram(tokens.ToArray(), 5, 1)

            tokenization.Add(id, tokens)
            trigrams.Add(id, triGramList)
            penta_grams.Add(id, penta_gram)

            ' The third argument True replaces the matched token in each kept gram with the field
            ' name, turning value-bearing grams into templates.
            Dim invoiceAnalysis = Analyze(diversify_field, triGramList, True)
            Dim invoiceAnalysisN = Analyze(diversify_field, penta_gram, True)

            ' Creates the bucket for this supplier number the first time it is seen; the invoice
            ' id is then added under it, and ids are unique because they come from the keys of
            ' texts.
            If (Not typeOfInvoice.ContainsKey(type)) Then
                typeOfInvoice.Add(type, New Dictionary(Of Integer, Dictionary(Of String, Dictionary(Of String, List(Of String())))))
            End If

            typeOfInvoice(type).Add(id, invoiceAnalysis)

            If (Not typeOfInvoiceNgram.ContainsKey(type)) Then
                typeOfInvoiceNgram.Add(type, New Dictionary(Of Integer, Dictionary(Of String, Dictionary(Of String, List(Of String())))))
            End If

            typeOfInvoiceNgram(type).Add(id, invoiceAnalysisN)

        Next

        Dim systaggedresultsStr = New ArrayList()


        '--------------------------------------------------------------
        ' SaveTrainingData
        '--------------------------------------------------------------
        For Each key_value_outer As KeyValuePair(Of String, Dictionary(Of Integer, Dictionary(Of String, Dictionary(Of String, List(Of String()))))) In typeOfInvoice
            ' Writes one row per invoice and field with the tri-gram templates. item.Value holds a
            ' single entry, keyed by the field's first variant (see Analyze), so First() reaches
            ' all grams found for that field.
            Dim supplierNumber As String = key_value_outer.Key

            For Each lv As KeyValuePair(Of Integer, Dictionary(Of String, Dictionary(Of String, List(Of String())))) In key_value_outer.Value
                Dim lId As Integer = lv.Key

                For Each item As KeyValuePair(Of String, Dictionary(Of String, List(Of String()))) In lv.Value


                    ' item.Key, the field name, goes into str_field of the gram row.
                    Dim sn As String = item.Key
                    Dim tstr = New ArrayList()

                    For Each field In item.Value.First().Value

                        ' Each gram's tokens are joined by "}" and the grams by ";". Example:
                        ' grams {TOTAL, dec_total, SEK} and {dec_total, SEK, MOMS} give
                        ' "TOTAL}dec_total}SEK;dec_total}SEK}MOMS". A field with no matching grams
                        ' is stored as an empty string.
                        Dim fstr = String.Join("}", field)
                        tstr.Add(fstr)

                    Next

                    Dim tokensString = String.Join(";", tstr.ToArray().[Select](Function(x) x.ToString()).ToArray())

                    ' ExecuteNonQuery returns the number of rows updated; zero, or an UPDATE that
                    ' threw and left ustr at 0, leads to the INSERT below, so the row for this
                    ' invoice, supplier, field, n and step is updated if present and inserted
                    ' otherwise.
                    Dim ustr = 0
                    Try ' Update


                        Dim sql_update As String = "UPDATE supplierinvoice_gram SET str_ngram = '" & toSQLstr(tokensString) & "' WHERE int_supplierinvoice = '" &
                            toSQLint(lId) & "' AND str_supplier_number = '" & toSQLstr(supplierNumber) &
                            "' AND str_field = '" & toSQLstr(sn) & "' AND int_n = '3' AND int_step = '1'"

                        ustr = New SqlClient.SqlCommand(sql_update, conn).ExecuteNonQuery()
                    Catch ex As Exception
                        log("Error ProcessOCRData - tri-grams update str_ngram: " + ex.Message)
                    End Try

                    If (ustr = 0) Then ' Insert
                        Try
                            Dim sql_insert As Object = "INSERT INTO supplierinvoice_gram (int_supplierinvoice, str_supplier_number, str_field, str_ngram, int_n, int_step)" &
                                "VALUES ('" & toSQLint(lId) & "','" & toSQLstr(supplierNumber) & "','" & toSQLstr(sn) & "','" & toSQLstr(tokensString) & "','" & 3 & "','" & 1 & "')"

                            Dim inst = New SqlClient.SqlCommand(sql_insert, conn).ExecuteNonQuery()
                        Catch ex As Exception
                            log("Error ProcessOCRData - tri-grams insert supplierinvoice_gram: " + ex.Message)
                        End Try
                    End If

                    ' The token list is serialized to XML with XmlSerializer and stored in
                    ' str_tokens together with int_processed_for_training = 1, which keeps the
                    ' invoice out of the next LoadData unless reprocess is set.
                    Dim tokenizationString As String = Nothing
                    Try ' Update tokenization
                        Dim stringWriter = New StringWriter()
                        Dim serializer = New XmlSerializer(GetType(List(Of String)))
                        serializer.Serialize(stringWriter, tokenization(lId))
                        tokenizationString = stringWriter.ToString()
                    Catch ex As Exception
                        log("Error ProcessOCRData - tri-grams Serialize str_tokens: " + ex.Message)
                    End Try

                    Try
                        Dim sql_update_tok As Object = "UPDATE supplierinvoice SET str_tokens = '" & toSQLstr(tokenizationString) & "', int_processed_for_training = 1 WHERE id = '" &
                                    toSQLint(lId) & "'"
                        Dim ust = New SqlClient.SqlCommand(sql_update_tok, conn).ExecuteNonQuery()
                    Catch ex As Exception
                        log("Error ProcessOCRData - tri-grams update str_tokens: " + ex.Message)
                    End Try
                Next

            Next

        Next

        '--------------------------------------------------------------
        ' SaveTestData
        '--------------------------------------------------------------

        For Each key_value_outer As KeyValuePair(Of String, Dictionary(Of Integer, Dictionary(Of String, Dictionary(Of String, List(Of String()))))) In typeOfInvoiceNgram
            ' Progress output: "#" per supplier group and "." per invoice.
            Console.Write("#")

            Dim supplierNumber As String = key_value_outer.Key

            For Each lv As KeyValuePair(Of Integer, Dictionary(Of String, Dictionary(Of String, List(Of String())))) In key_value_outer.Value
                Dim lId As Integer = lv.Key


                Console.Write(".")

                For Each item As KeyValuePair(Of String, Dictionary(Of String, List(Of String()))) In lv.Value
                    Dim sn As String = item.Key
                    Dim tstr = New ArrayList()

                    For Each field In item.Value.First().Value
                        Dim fstr = String.Join("}", field)
                        tstr.Add(fstr)
                    Next

                    Dim tokensString = String.Join(";", tstr.ToArray().[Select](Function(x) x.ToString()).ToArray())
                    Dim ustr = 0

                    Try 'Update
                        ' Same upsert as the tri-gram loop, for the penta-gram templates; these
                        ' rows carry int_n 5 and int_step 2 in both the WHERE clause and the
                        ' INSERT, so they never overwrite the int_n 3, int_step 1 rows.
                        Dim sql_update As String = "UPDATE supplierinvoice_gram SET str_ngram = '" & toSQLstr(tokensString) & "' WHERE int_supplierinvoice = '" &
                                    toSQLint(lId) & "' AND str_supplier_number = '" & toSQLstr(supplierNumber) &
                                    "' AND str_field = '" & toSQLstr(sn) & "' AND int_n = '5' AND int_step = '2'"

                        ustr = New SqlClient.SqlCommand(sql_update, conn).ExecuteNonQuery()
                    Catch ex As Exception
                        log("Error ProcessOCRData - penta update str_ngram: " + ex.Message)
                    End Try

                    If ustr = 0 Then ' Insert
                        Try
                            Dim sql_insert = "INSERT INTO supplierinvoice_gram (int_supplierinvoice, str_supplier_number, str_field, str_ngram, int_n, int_step) VALUES ('" &
                                        toSQLint(lId) & "','" & toSQLstr(supplierNumber) &
                                        "','" & toSQLstr(sn) & "','" & toSQLstr(tokensString) & "','" & 5 & "','" & 2 & "')"

                            Dim inst = New SqlClient.SqlCommand(sql_insert, conn).ExecuteNonQuery()
                        Catch ex As Exception
                            log("Error ProcessOCRData - penta insert supplierinvoice_gram: " + ex.Message)
                        End Try
                    End If


                    Dim tokenizationString As String
                    Dim stringWriter = New StringWriter()
                    ' Update tokenization
                    Try
                        Dim serializer = New XmlSerializer(GetType(List(Of String)))
                        serializer.Serialize(stringWriter, tokenization(lId))
                    Catch ex As Exception
                        log("Error ProcessOCRData - penta serialize str_tokens: " + ex.Message)
                    End Try
                    ' This runs even when Serialize threw, so str_tokens then receives whatever
                    ' the writer holds, possibly an empty string, and the invoice is still marked
                    ' processed.
                    tokenizationString = stringWriter.ToString()
                    Try
                        Call New SqlClient.SqlCommand("UPDATE supplierinvoice SET str_tokens = '" & toSQLstr(tokenizationString) & "', int_processed_for_training = 1 WHERE id = '" &
                                toSQLint(lId) & "'", conn).ExecuteNonQuery()
                    Catch ex As Exception
                        log("Error ProcessOCRData - penta update str_tokens: " + ex.Message)
                    End Try

                Next

            Next

        Next

        Finally
            ' Closes the connection opened at the start, also when an uncaught exception ends the
            ' method.
            conn.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Wraps each found field value in tags named after the field key, and every other word in
    ''' neutral tags. Expects upper-cased text from PreProcess. Any exception is logged and yields
    ''' an empty string, and that empty string is what ProcessOCRData stores as str_tagged_ocrdata.
    ''' </summary>
    Private Function TagOCR(ByVal text As String, ByVal target_div As Dictionary(Of String, String())) As String

        Dim res As String

        Dim textToReturn As String
        Dim words_in_target As String()

        Try

            textToReturn = text

            ' FuzzyFind runs on textToReturn, which already holds the tags of earlier fields, so
            ' every position refers to that tagged text.
            For Each targetDivPair As KeyValuePair(Of String, String()) In target_div
                Dim targetDivKey As String = targetDivPair.Key
                Dim targetDivPairValueArr = targetDivPair.Value

                ' Variants are tried longest first, and once one is found the Exit For below skips
                ' the field's shorter variants, so a short variant cannot tag again inside a
                ' longer one already tagged.
                For Each target_part As String In targetDivPairValueArr.OrderByDescending(Function(item) item.Length).ToArray()

                    ' Variants of one or two characters are never searched, which also keeps
                    ' FuzzyFind from getting a needle too short for its needle(counter + 1)
                    ' lookup.
                    If target_part.Length > 2 Then
                        Dim findings = FuzzyFind(target_part, textToReturn)
                        ' diff_offset counts the tag characters inserted so far for this variant;
                        ' findings hold positions from before these insertions, so each start is
                        ' shifted by it.
                        Dim diff_offset As Integer = 0

                        For Each item As KeyValuePair(Of Integer, Integer) In findings

                            Dim start As Integer = item.Key
                            Dim length As Integer = item.Value

                            ' value is the matched text as it stands in the document, spaces
                            ' included, which can differ from the variant because FuzzyFind skips
                            ' spaces.
                            Dim value As String = textToReturn.Substring(start + diff_offset, length)
                            Dim words = Regex.Split(value, "\s+")

                            ' A match without inner whitespace gets one tag pair named after the
                            ' field. Example: in "TOTAL 1234,50 SEK" the variant "1234,50" is
                            ' found at (6, 7) and becomes "TOTAL <dec_total>1234,50</dec_total>
                            ' SEK".
                            If words.Count() = 1 Then
                                Dim tagged_part As String = If(item.Key = 0, "", textToReturn.Substring(0, item.Key + diff_offset))
                                Dim tag_start As String = "<" & targetDivKey & ">"
                                Dim tag_end As String = "</" & targetDivKey & ">"
                                Dim tagged_end_part As String = textToReturn.Substring(item.Key + diff_offset + item.Value)

                                textToReturn = String.Format("{0}{1}{2}{3}{4}", tagged_part, tag_start, value, tag_end, tagged_end_part)

                                diff_offset = diff_offset + (tag_start.Length + tag_end.Length)

                            Else
                                ' A match spanning several words is tagged word by word: the first
                                ' as field_start, inner words as field_cont and the last as
                                ' field_end. char_length_to_substract is the current word's offset
                                ' inside the match, advanced by the word length plus one, which
                                ' assumes one space between words. Example: "1 234,50" found for
                                ' "1234,50" becomes "<dec_total_start>1</dec_total_start>
                                ' <dec_total_end>234,50</dec_total_end>".
                                Dim char_length_to_substract As Integer = 0
                                For i As Integer = 0 To words.Count() - 1
                                    Dim tagged_part, tag_start, tag_end, tagged_end_part As String
                                    tagged_part = ""
                                    tag_start = ""
                                    tag_end = ""
                                    tagged_end_part = ""

                                    If i = 0 Then
                                        tagged_part = If(item.Key = 0, "", textToReturn.Substring(0, item.Key + diff_offset + char_length_to_substract))
                                        tag_start = "<" & targetDivKey & "_start>"
                                        tag_end = "</" & targetDivKey & "_start>"
                                        tagged_end_part = textToReturn.Substring(item.Key + diff_offset + char_length_to_substract + words(i).Length)
                                        char_length_to_substract = char_length_to_substract + (words(i).Length + 1)
                                    ElseIf i = words.Count() - 1 Then
                                        tagged_part = textToReturn.Substring(0, item.Key + diff_offset + char_length_to_substract)
                                        tag_start = "<" & targetDivKey & "_end>"
                                        tag_end = "</" & targetDivKey & "_end>"
                                        tagged_end_part = textToReturn.Substring(item.Key + char_length_to_substract + diff_offset + words(i).Length)
                                    ElseIf i < words.Count() - 1 Then
                                        tagged_part = textToReturn.Substring(0, item.Key + diff_offset + char_length_to_substract)
                                        tag_start = "<" & targetDivKey & "_cont>"
                                        tag_end = "</" & targetDivKey & "_cont>"
                                        tagged_end_part = textToReturn.Substring(item.Key + diff_offset + char_length_to_substract + words(i).Length)

                                        char_length_to_substract = char_length_to_substract + (words(i).Length + 1)
                                    End If
                                    textToReturn = String.Format("{0}{1}{2}{3}{4}", tagged_part, tag_start, words(i), tag_end, tagged_end_part)
                                    diff_offset = diff_offset + (tag_start.Length + tag_end.Length)
                                Next

                            End If

                        Next

                        ' Stops at the first variant found at least once; if none is found, every
                        ' variant longer than two characters is tried.
                        If findings.Count > 0 Then Exit For

                    End If

                    Dim matchText = Regex.Matches(text, "\s" + Regex.Escape(target_part) + "\s")

                Next



            Next

            ' Splitting on whitespace puts each word of a multi-word match into its own entry,
            ' each still carrying its own tag pair.
            words_in_target = Regex.Split(textToReturn, "\s+")
            ' Mark all untagged words as neutral
            For i As Integer = 0 To words_in_target.GetUpperBound(0)
                Dim target_text As String = words_in_target(i)
                ' A word that starts with "<" and has a later ">" counts as tagged and is left as
                ' it is.
                If Not Regex.IsMatch(target_text, "^<.*>.*$") Then
                    words_in_target(i) = "<neutral>" & target_text & "</neutral>"
                End If
            Next

            ' Words are joined with single spaces, so runs of whitespace in the OCR text, line
            ' breaks included, collapse into one space.
            res = String.Join(" ", words_in_target.ToArray())
        Catch ex As Exception
            res = ""
            log("Error TagOCR: " + ex.Message)
        End Try

        Return res


    End Function

    ''' <summary>
    ''' Finds every occurrence of needle in haystack, ignoring case and any haystack spaces between
    ''' the needle's characters, and returns (start, length) pairs in haystack positions, the length
    ''' covering the skipped spaces. Apart from spaces matching is strict: the first other differing
    ''' character drops the attempt. Example: "ABC" in "XA B CY" gives one pair (1, 5), covering "A
    ''' B C". Spaces inside the needle are never matched, because haystack spaces are skipped before
    ''' comparing.
    ''' </summary>
    Public Shared Function FuzzyFind(needle As String, haystack As String) As List(Of KeyValuePair(Of Integer, Integer))

        needle = needle.ToUpper()
        haystack = haystack.ToUpper()

        Dim res = New List(Of KeyValuePair(Of Integer, Integer))()
        Dim start = 0
        Dim counter = 0
        Dim pos_start As Integer

        ' When the loop condition is checked, counter is 0 unless the scan ran off the end, so a
        ' needle of three or more characters keeps searching while text remains, and a shorter
        ' needle stops after the first attempt.
        Do
            ' counter is always 0 here, so each pass looks for the needle's first character from
            ' start.
            pos_start = haystack.IndexOf(needle(counter), start)
            ' No further occurrence of the first character, which includes an empty haystack, ends
            ' the search with the pairs found so far.
            If pos_start = -1 Then Exit Do
            ' Stays at the end of the text when the scan below reaches it, which ends the search.
            start = haystack.Length

            ' Each pass either records a full match and resumes after it, or on a mismatch retries
            ' from one past pos_start, so every candidate start is examined while recorded matches
            ' never overlap.
            For i As Integer = pos_start + 1 To haystack.Length - 1

                If haystack(i) <> " " Then

                    If haystack(i) = needle(counter + 1) Then
                        counter = counter + 1

                        If (counter < (needle.Length() - 1)) Then Continue For

                        Dim pos_end = i

                        res.Add(New KeyValuePair(Of Integer, Integer)(pos_start, pos_end - pos_start + 1))
                        counter = 0
                        start = i + 1

                    Else
                        ' On the first non-space mismatch the partial match is dropped and the
                        ' search resumes one character after where the partial match began.
                        counter = 0
                        start = pos_start + 1
                    End If

                    Exit For
                End If

            Next

        Loop While (counter < needle.Length() - 2 And start < haystack.Length() And pos_start <> -1)

        Return res

    End Function

    ''' <summary>
    ''' Reads up to 20 of the most recently created invoices that are already processed for
    ''' training, have int_status of at least 2 and are not excluded, and splits them between the
    ''' _Training and _Test collections. Unlike LoadData it spans all suppliers and stores
    ''' str_ocrdata without preProcessOCRData.
    ''' </summary>
    Public Sub CreateTrainingAndTestData(distribution As Decimal)

        conn.Open()
        Try

        Dim sql = "select str_supplier_number, COUNT(*) as c from supplierinvoice WITH (nolock) group by str_supplier_number order by c desc"
        Dim cmd = New SqlClient.SqlCommand(sql, conn)
        Dim reader = cmd.ExecuteReader()
        Dim suppliersGrouped As List(Of String) = New List(Of String)()

        While reader.Read
            ' A group's COUNT(*) is at least 1, so every supplier number read is kept; a NULL
            ' supplier number becomes an empty string here.
            If CType(reader("c"), Integer) >= 1 Then suppliersGrouped.Add(reader("str_supplier_number").ToString())
        End While
        reader.Close()


        '   Get all types of invoices with a number of samples
        Dim idToText = New Dictionary(Of Integer, String)()
        Dim idToTarget = New Dictionary(Of Integer, Dictionary(Of String, String))()

        '   Get samples
        sql = "SELECT top 20 id, str_ocrdata, str_type_of_invoice, str_supplier_number, str_supplier_name, str_customer_number, str_invoice_number, " +
              "str_organisation_number, str_profit_centre, int_constructionvat, dec_total, dec_vat_amount, str_invoice_date, " +
              "str_due_date FROM supplierinvoice WITH (nolock) WHERE int_processed_for_training = 1 AND int_status >= 2 " +
              "AND str_supplier_number IN ('" + String.Join("','", suppliersGrouped.ToArray.[Select](Function(x) x.ToString().Replace("'", "''")).ToArray()) + "') " +
              "AND int_exclude_for_training = 0 order by time_created desc"

        Dim cmd2 = New SqlClient.SqlCommand(sql, conn)
        Dim reader2 = cmd2.ExecuteReader()


        While reader2.Read()
            idToText.Add(reader2("id"), reader2("str_ocrdata"))
            idToTarget.Add(reader2("id"), New Dictionary(Of String, String) From {
                            {"str_type_of_invoice", reader2("str_type_of_invoice").ToString()},
                            {"str_supplier_number", reader2("str_supplier_number").ToString()},
                            {"str_supplier_name", reader2("str_supplier_name").ToString()},
                            {"str_customer_number", reader2("str_customer_number").ToString()},
                            {"str_invoice_number", reader2("str_invoice_number").ToString()},
                            {"str_organisation_number", reader2("str_organisation_number").ToString()},
                            {"str_profit_centre", reader2("str_profit_centre").ToString()},
                            {"int_constructionvat", reader2("int_constructionvat").ToString()},
                            {"dec_total", reader2("dec_total").ToString()},
                            {"dec_vat_amount", reader2("dec_vat_amount").ToString()},
                            {"str_invoice_date", reader2("str_invoice_date").ToString()},
                            {"str_due_date", reader2("str_due_date").ToString()}
                        }
                            )
        End While

        reader2.Close()

        '-------------------------------------
        ' Figure out how to split up the data
        ' split the data into training/test <distribution B>/(1-B)
        '-------------------------------------

        Dim distributeIndexLimit As Decimal = Math.Floor(idToText.Count * distribution) ' the rest goes to test
        ' Example: 20 rows and distribution 0.8 give 16 training and 4 test invoices; 7 rows and
        ' 0.5 give 3 and 4, since the training share is rounded down. A distribution of 0 puts
        ' everything in test, and 1 puts everything in training.
        Dim distributeIndexLimitTest As Decimal = idToText.Count - distributeIndexLimit

        Dim ti = 0
        ' The first distributeIndexLimit invoices in the dictionary's enumeration order go to
        ' training. A second call on the same instance adds to the existing collections, and
        ' Dictionary.Add throws when an id is already there.
        For Each kvInvoice In idToText
            If ti < distributeIndexLimit Then
                ' store in training data
                texts_Training.Add(kvInvoice.Key, kvInvoice.Value)
                targets_Training.Add(kvInvoice.Key, idToTarget(kvInvoice.Key))
            Else
                ' store in testdata
                texts_Test.Add(kvInvoice.Key, kvInvoice.Value)
                targets_Test.Add(kvInvoice.Key, idToTarget(kvInvoice.Key))
            End If
            ti = ti + 1
        Next

        Finally
            conn.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Upper-cases the text before it is tagged and tokenized. The pattern \\n matches a backslash
    ''' followed by the letter n, not line-break characters.
    ''' </summary>
    Public Function PreProcess(ByVal text As String) As String

        text = text.ToUpper() ' Convert to upper case
        Dim replaceString As String = ""
        Dim text_work As String = Regex.Replace(text, "\\n", replaceString) ' ta bort '\n' om sådana finns sparade från test

        Return text_work
    End Function

    ''' <summary>
    ''' Returns every run of three consecutive tokens, so k tokens give k - 2 trigrams. Example: A B
    ''' C D gives {A, B, C} and {B, C, D}. Fewer than three tokens, none included, give an empty
    ''' list, since the upper bound then falls below 0.
    ''' </summary>
    Public Function TriGram(ByVal tokens As String()) As List(Of String())

        Dim trigrams As New List(Of String())


        For i As Integer = 0 To tokens.GetUpperBound(0) - 2
            trigrams.Add(New String() {tokens(i), tokens(i + 1), tokens(i + 2)})
        Next

        Return trigrams


    End Function

    ''' <summary>
    ''' Each gram takes n tokens spaced s apart, spanning (n - 1) * s + 1 tokens, and the last start
    ''' index is the token count minus that span. Example: 9 tokens with n 5 and s 1 give starts 0
    ''' to 4, five grams; with s 2 the span is 9 and only start 0 fits, giving tokens 0, 2, 4, 6 and
    ''' 8. Too few tokens give an empty list.
    ''' </summary>
    Public Function NGram(tokens As String(), n As Integer, s As Integer) As List(Of String())

        ' n = number of tokens in each gram, s = step between the tokens

        Dim mtx = New List(Of String())

        For i As Integer = 0 To tokens.GetUpperBound(0) - (n + (n - 1) * (s - 1)) + 1
            Dim tmp As New List(Of String)

            For j As Integer = 0 To n - 1
                tmp.Add(tokens(i + j * s))
            Next

            mtx.Add(tmp.ToArray())

        Next

        Return mtx

    End Function

    ''' <summary>
    ''' Builds, for each of the twelve header fields, the ways its stored value may be written in
    ''' the OCR text. Decimal fields get comma, point and space forms, with thousands grouping when
    ''' the integer part has more than three digits; matching dates get numeric and month-name
    ''' forms; long invoice numbers get split forms; every other value is kept as its only variant.
    ''' Every target must hold all header keys, or the lookup throws KeyNotFoundException.
    ''' </summary>
    Private Function Diversify(target As Dictionary(Of String, String)) As Dictionary(Of String, String())

        Dim res As New Dictionary(Of String, String())

        For Each hp As KeyValuePair(Of String, String()) In header

            Dim targetText As String = target(hp.Key)
            Dim tar As String = hp.Key
            Dim hpValType As String = hp.Value(0)

            Dim currentMatch As Match


            If hpValType = "decimal" Then
                ' Takes the first run of digits, a comma or point, and digits. A value with no
                ' comma or point, an empty one included, does not match, its groups are empty, and
                ' the field's variants become ",", ".", " " and an empty string.
                currentMatch = Regex.Match(targetText, "(\d*)([,\.])(\d*)")
                Dim collStr1 As String = ""
                Dim collStr2 As String = ""
                Dim collStr3 As String = ""

                ' Only integer parts longer than three digits get grouped forms. collStr1,
                ' collStr2 and collStr3 rebuild the digits from the right, putting ".", "," or " "
                ' before every third digit from the end when more digits follow; j counts digits
                ' since the last separator. Example: 12345.67 gives 12.345, 12,345 and 12 345.
                If currentMatch.Groups(1).Value.ToString().Length > 3 Then
                    Dim decStr As String = currentMatch.Groups(1).Value.ToString()
                    Dim decSeparator As String = If(currentMatch.Groups(2).Value = ",", ".", ",")

                    Dim j As Integer = 0
                    For i As Integer = decStr.Length To 1 Step -1
                        collStr1 = decStr(i - 1) + collStr1
                        collStr2 = decStr(i - 1) + collStr2
                        collStr3 = decStr(i - 1) + collStr3

                        If j = 2 And i > 1 Then
                            collStr1 = "." + collStr1
                            collStr2 = "," + collStr2
                            collStr3 = " " + collStr3
                            j = 0
                        Else

                            j = j + 1
                        End If

                    Next

                    ' Done with loop making collStr1 and 2

                    Dim finalDecArr As String() = New String() {currentMatch.Groups(1).Value + "," + currentMatch.Groups(3).Value, currentMatch.Groups(1).Value + "." + currentMatch.Groups(3).Value, currentMatch.Groups(1).Value + " " + currentMatch.Groups(3).Value, currentMatch.Groups(1).Value, collStr1.ToString() + "," + currentMatch.Groups(3).Value, collStr2.ToString() + "." + currentMatch.Groups(3).Value, collStr1.ToString() + " ," + currentMatch.Groups(3).Value, collStr2.ToString() + " ." + currentMatch.Groups(3).Value, collStr1.ToString().Replace(".", " ") + "," + currentMatch.Groups(3).Value, collStr2.ToString().Replace(",", " ") + "." + currentMatch.Groups(3).Value, collStr3}

                    ' For 12345.67 the eleven variants are "12345,67", "12345.67", "12345 67",
                    ' "12345", "12.345,67", "12,345.67", "12.345 ,67", "12,345 .67", "12 345,67",
                    ' "12 345.67" and "12 345".
                    res.Add(tar, finalDecArr)
                Else ' No point in running replace and such...
                    ' With three or fewer integer digits there is no grouping, so four variants
                    ' remain: for 150.00 they are "150,00", "150.00", "150 00" and "150".
                    res.Add(tar, New String() {currentMatch.Groups(1).Value + "," + currentMatch.Groups(3).Value, currentMatch.Groups(1).Value + "." + currentMatch.Groups(3).Value,
                                               currentMatch.Groups(1).Value + " " + currentMatch.Groups(3).Value, currentMatch.Groups(1).Value})
                End If

            ElseIf hpValType = "date" AndAlso Regex.IsMatch(targetText, "(\d{2})(\d{2})-(\d{2})-(\d{2})") Then
                ' Expects yyyy-mm-dd. The groups hold the century, the two-digit year, the month
                ' and the day. A value that does not match is kept as its only variant by the
                ' general branch below.
                currentMatch = Regex.Match(targetText, "(\d{2})(\d{2})-(\d{2})-(\d{2})")
                Dim month As String = currentMatch.Groups(3).Value
                ' MonthName gives the full and, with True, the abbreviated month name of the
                ' current culture; a month outside 1 to 12 makes it throw, and that exception
                ' leaves ProcessOCRData.
                Dim monthNameL As String = MonthName(CType(month, Integer))
                Dim monthNameS As String = MonthName(CType(month, Integer), True)
                Dim neutralMonth As String = ""
                ' neutralMonth takes group 4, the day, with a leading zero removed, so day 05
                ' becomes 5; the month-name forms use it in place of the two-digit day.
                If currentMatch.Groups(4).Value(0) = "0" Then
                    neutralMonth = currentMatch.Groups(4).Value(1)
                Else
                    neutralMonth = currentMatch.Groups(4).Value
                End If

                ' The variants cover four-digit and two-digit years in several orders with "-",
                ' ":", ".", "/", a space or no separator, plus day, month name and year forms with
                ' the name as the culture writes it, fully upper-cased and with a capital first
                ' letter, each with the padded and unpadded day.
                res.Add(tar, New String() {
                            currentMatch.Groups(1).Value + currentMatch.Groups(2).Value + "-" + currentMatch.Groups(3).Value + "-" + currentMatch.Groups(4).Value,
                            currentMatch.Groups(4).Value + "-" + currentMatch.Groups(3).Value + "-" + currentMatch.Groups(1).Value + currentMatch.Groups(2).Value,
                            currentMatch.Groups(1).Value + currentMatch.Groups(2).Value + ":" + currentMatch.Groups(3).Value + ":" + currentMatch.Groups(4).Value,
                            currentMatch.Groups(4).Value + ":" + currentMatch.Groups(3).Value + ":" + currentMatch.Groups(1).Value + currentMatch.Groups(2).Value,
                            currentMatch.Groups(1).Value + currentMatch.Groups(2).Value + "." + currentMatch.Groups(3).Value + "." + currentMatch.Groups(4).Value,
                            currentMatch.Groups(1).Value + currentMatch.Groups(2).Value + currentMatch.Groups(3).Value + currentMatch.Groups(4).Value,
                            currentMatch.Groups(4).Value + "." + currentMatch.Groups(3).Value + "." + currentMatch.Groups(1).Value + currentMatch.Groups(2).Value,
                            currentMatch.Groups(2).Value + "/" + currentMatch.Groups(3).Value + "/" + currentMatch.Groups(4).Value,
                            currentMatch.Groups(4).Value + "/" + currentMatch.Groups(3).Value + "/" + currentMatch.Groups(2).Value,
                            currentMatch.Groups(2).Value + "." + currentMatch.Groups(3).Value + "." + currentMatch.Groups(4).Value,
                            currentMatch.Groups(4).Value + "." + currentMatch.Groups(3).Value + "." + currentMatch.Groups(2).Value,
                            currentMatch.Groups(2).Value + currentMatch.Groups(3).Value & currentMatch.Groups(4).Value,
                            currentMatch.Groups(2).Value + "-" + currentMatch.Groups(3).Value & "-" & currentMatch.Groups(4).Value,
                            currentMatch.Groups(4).Value + currentMatch.Groups(3).Value & currentMatch.Groups(2).Value,
                            currentMatch.Groups(2).Value + " " + currentMatch.Groups(3).Value + " " + currentMatch.Groups(4).Value,
                            currentMatch.Groups(4).Value + " " + currentMatch.Groups(3).Value + " " + currentMatch.Groups(2).Value,
                            currentMatch.Groups(4).Value + " " + monthNameL + " " + currentMatch.Groups(2).Value,
                            currentMatch.Groups(4).Value + " " + monthNameL + " " + currentMatch.Groups(1).Value + currentMatch.Groups(2).Value,
                            currentMatch.Groups(4).Value + " " + monthNameS + " " + currentMatch.Groups(2).Value,
                            currentMatch.Groups(4).Value + " " + monthNameS + " " + currentMatch.Groups(1).Value + currentMatch.Groups(2).Value,
                            neutralMonth + " " + monthNameL + " " + currentMatch.Groups(2).Value,
                            neutralMonth + " " + monthNameL + " " + currentMatch.Groups(1).Value + currentMatch.Groups(2).Value,
                            neutralMonth + " " + monthNameS + " " + currentMatch.Groups(2).Value,
                            neutralMonth + " " + monthNameS + " " + currentMatch.Groups(1).Value + currentMatch.Groups(2).Value,
                            currentMatch.Groups(4).Value + " " + monthNameL.ToUpper + " " + currentMatch.Groups(2).Value,
                            currentMatch.Groups(4).Value + " " + monthNameL.ToUpper + " " + currentMatch.Groups(1).Value + currentMatch.Groups(2).Value,
                            currentMatch.Groups(4).Value + " " + monthNameS.ToUpper + " " + currentMatch.Groups(2).Value,
                            currentMatch.Groups(4).Value + " " + monthNameS.ToUpper + " " + currentMatch.Groups(1).Value + currentMatch.Groups(2).Value,
                            neutralMonth + " " + monthNameL.ToUpper + " " + currentMatch.Groups(2).Value,
                            neutralMonth + " " + monthNameL.ToUpper + " " + currentMatch.Groups(1).Value + currentMatch.Groups(2).Value,
                            neutralMonth + " " + monthNameS.ToUpper + " " + currentMatch.Groups(2).Value,
                            neutralMonth + " " + monthNameS.ToUpper + " " + currentMatch.Groups(1).Value + currentMatch.Groups(2).Value,
                            currentMatch.Groups(4).Value + " " + monthNameL.ToUpper.Substring(0, 1) + monthNameL.ToLower.Substring(1) + " " + currentMatch.Groups(2).Value,
                            currentMatch.Groups(4).Value + " " + monthNameL.ToUpper.Substring(0, 1) + monthNameL.ToLower.Substring(1) + " " + currentMatch.Groups(1).Value + currentMatch.Groups(2).Value,
                            currentMatch.Groups(4).Value + " " + monthNameL.ToUpper.Substring(0, 1) + monthNameS.ToLower.Substring(1) + " " + currentMatch.Groups(2).Value,
                            currentMatch.Groups(4).Value + " " + monthNameL.ToUpper.Substring(0, 1) + monthNameS.ToLower.Substring(1) + " " + currentMatch.Groups(1).Value + currentMatch.Groups(2).Value,
                            neutralMonth + " " + monthNameL.ToUpper.Substring(0, 1) + monthNameL.ToLower.Substring(1) + " " + currentMatch.Groups(2).Value,
                            neutralMonth + " " + monthNameL.ToUpper.Substring(0, 1) + monthNameL.ToLower.Substring(1) + " " + currentMatch.Groups(1).Value + currentMatch.Groups(2).Value,
                            neutralMonth + " " + monthNameL.ToUpper.Substring(0, 1) + monthNameS.ToLower.Substring(1) + " " + currentMatch.Groups(2).Value,
                            neutralMonth + " " + monthNameL.ToUpper.Substring(0, 1) + monthNameS.ToLower.Substring(1) + " " + currentMatch.Groups(1).Value + currentMatch.Groups(2).Value
            })

            Else ' General TEXT and NUMBER missmatch
                If hpValType = "invoiceNumber" Then
                    ' An invoice number longer than five characters also gets forms with " - "
                    ' inserted after the fifth and after the fourth character: 1234567 gives
                    ' "1234567", "12345 - 67" and "1234 - 567".
                    If targetText.Length > 5 Then
                        res.Add(tar, New String() {targetText, targetText.Substring(0, 5) + " - " + targetText.Substring(5), targetText.Substring(0, 4) + " - " + targetText.Substring(4)})
                    Else
                        res.Add(tar, New String() {targetText})
                    End If
                Else
                    res.Add(tar, New String() {targetText})
                End If

            End If

        Next

        Return res

    End Function

    ''' <summary>
    ''' For each field except str_type_of_invoice, collects every gram that holds one of the field's
    ''' variants as a whole token, compared exactly and case-sensitively. With templatize, the first
    ''' occurrence of that variant in the copy is replaced by the field name, so the kept gram shows
    ''' the context around the value. Example: variant "1234,50" and gram {"TOTAL", "1234,50",
    ''' "SEK"} give {"TOTAL", "dec_total", "SEK"}.
    ''' </summary>
    Private Function Analyze(target As Dictionary(Of String, String()), tgs As List(Of String()), templatize As Boolean) As _
        Dictionary(Of String, Dictionary(Of String, List(Of String())))

        Dim res As New Dictionary(Of String, Dictionary(Of String, List(Of String())))


        For Each bn As KeyValuePair(Of String, String()) In target

            If bn.Key <> "str_type_of_invoice" Then

                ' All grams of a field are filed under its first variant, so the inner dictionary
                ' has a single entry per field, which the save loops in ProcessOCRData rely on
                ' when they call First(). A gram holding two variants of the same field is added
                ' once for each.
                Dim typeStr As String = bn.Value(0)

                For Each typeVal As String In bn.Value

                    If Not res.ContainsKey(bn.Key) Then
                        res.Add(bn.Key, New Dictionary(Of String, List(Of String())))
                    End If

                    If Not res(bn.Key).ContainsKey(typeStr) Then
                        res(bn.Key).Add(typeStr, New List(Of String())())
                    End If

                    For Each curr_gram As String() In tgs
                        ' Cloned so that replacing a token leaves the gram arrays shared with the
                        ' trigrams and penta_grams lists in ProcessOCRData unchanged.
                        Dim this_gram As String() = CType(curr_gram.Clone(), String())

                        If this_gram.Contains(typeVal) Then

                            If templatize Then
                                this_gram(Array.IndexOf(this_gram, typeVal)) = bn.Key
                            End If

                            res(bn.Key)(typeStr).Add(this_gram)

                        End If
                    Next
                Next

            End If
        Next

        Return res

    End Function

    Shared Function Tokenize(text As String) As List(Of String)

        Dim tokens = New List(Of String)()

        Dim pattern As String = "\d{1,3}([,\. ]?\d{3})* 00(?:\s)|[0-9Il]{1,3}([,\. ]?[0-9Il]{3})*([,\.])\d{2}(?:\s)|[A-Öa-ö0-9_\-\?\(\)\&%\+\.\#:"",;\*']+"

        Dim matches = Regex.Matches(text, pattern)


        For Each tokenMatch As Match In matches
            tokens.Add(tokenMatch.ToString().Trim())
        Next

        Return tokens

    End Function


    ''' <summary>
    ''' Formats a Diversify result as one "(field, variant, variant, ...)" line per field, writes a
    ''' heading and each line to log, and returns the same text with CR LF after every line.
    ''' </summary>
    Private Function CompileDiversivierToLog(ByVal res As Dictionary(Of String, String())) As String

        Dim response As String = ""
        Dim lstLogging As New List(Of String)

        For Each item As KeyValuePair(Of String, String()) In res
            lstLogging.Add(String.Format("({0}, {1})", item.Key, String.Join(", ", item.Value.ToArray())))

        Next

        log("RESULT OF DIVERSIFIER")
        response = response & "RESULT OF DIVERSIFIER" & vbCrLf

        For Each loggingString As String In lstLogging
            response = response & loggingString & vbCrLf
            log(loggingString)
        Next
        Return response

    End Function

End Class
