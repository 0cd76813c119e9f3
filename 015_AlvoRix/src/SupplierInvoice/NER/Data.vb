Imports System.Data.SqlClient
Imports System.Text.RegularExpressions
Imports System.IO
Imports System.Xml.Serialization

Namespace SupplierInvoice.NER

Public Class Data
    Private log As Action(Of String)
    Private toSQLstr As Func(Of String, String)
    Private toSQLint As Func(Of String, Integer)
    Private conn As SqlConnection

    Public reprocess As Boolean
    Public ids As ArrayList
    Public texts As Dictionary(Of Integer, String)
    Public targets As Dictionary(Of Integer, Dictionary(Of String, String))

    Public texts_Training As New Dictionary(Of Integer, String)
    Public targets_Training As New Dictionary(Of Integer, Dictionary(Of String, String))

    Public texts_Test As New Dictionary(Of Integer, String)
    Public targets_Test As New Dictionary(Of Integer, Dictionary(Of String, String))
    Public reprocessOcr As Boolean = False
    Public domainDataDict As Dictionary(Of String, String)

    ''' <summary>
    ''' Field name mapped to {kind, pattern}. Diversify reads the kind to choose how variants are
    ''' generated. The keys fix which fields are diversified, and every key must exist in each
    ''' target dictionary.
    ''' </summary>
    Private header As New Dictionary(Of String, String()) From {
        {"str_type_of_invoice", {"string", ".+"}},
        {"str_supplier_number", {"string", ".+"}},
        {"str_supplier_name", {"string", ".+"}},
        {"str_customer_number", {"string", ".+"}},
        {"str_invoice_number", {"invoiceNumber", ".+"}},
        {"str_organisation_number", {"string", ".+"}},
        {"str_profit_centre", {"string", ".+"}},
        {"int_constructionvat", {"integer", ".+"}},
        {"dec_total", {"decimal", ".+"}},
        {"dec_vat_amount", {"decimal", ".+"}},
        {"str_invoice_date", {"date", "^\d{4}-\d{2}-\d{2}$"}},
        {"str_due_date", {"date", "^\d{4}-\d{2}-\d{2}$"}}
    }

    ''' <summary>
    ''' Only the connection string is stored here; each method opens and closes the connection
    ''' itself. reprocessOcr and domainDataDict are not set here.
    ''' </summary>
    Public Sub New(reprocessArg As Boolean, dsn As String, ByRef toSQLintArg As Func(Of String, Integer), ByRef toSQLstrArg As Func(Of String, String), ByRef logArg As Action(Of String))
        toSQLint = toSQLintArg
        toSQLstr = toSQLstrArg
        log = logArg

        texts_Training = New Dictionary(Of Integer, String)
        texts_Test = New Dictionary(Of Integer, String)

        targets_Training = New Dictionary(Of Integer, Dictionary(Of String, String))
        targets_Test = New Dictionary(Of Integer, Dictionary(Of String, String))

        conn = New SqlConnection(dsn)

        reprocess = reprocessArg
        ids = New ArrayList
        texts = New Dictionary(Of Integer, String)
        targets = New Dictionary(Of Integer, Dictionary(Of String, String))
    End Sub


    ''' <summary>
    ''' Applied to every loaded text before the domain replacements run.
    ''' </summary>
    Public Shared Function preProcessOCRData(ocr As String)
        Return Replace(ocr, "_", " ")
    End Function


    ''' <summary>
    ''' Order matters: LoadData fills texts, ApplyDomainKnowledge rewrites them, and ProcessOCRData
    ''' reads the rewritten texts. reprocessOcr and domainDataDict must be assigned before calling.
    ''' The result is always an empty string.
    ''' </summary>
    Public Function Run(strsupplierNumbr As String) As String
        LoadData(strsupplierNumbr)
        ApplyDomainKnowledge()
        ProcessOCRData(strsupplierNumbr)
        Return String.Empty
    End Function

    ''' <summary>
    ''' Loads data from the data layer and notify there are any invoices in the data
    ''' </summary>
    Private Sub LoadData(strsupplierNumbr As String)

        ' This clears the processed flag on every invoice in the table, not only those of
        ' strsupplierNumbr. Later runs without reprocess for any supplier then pick all of them up
        ' again.
        If reprocessOcr Then
            ' If we want to re-process all the existing invoices and reprocess the OCR data
            ' this code fires sql update statement, that flags all of the invoices to be re-processed
            conn.Open()
            Dim cUpdate As SqlCommand = New SqlCommand("UPDATE supplierinvoice SET int_processed_for_training = NULL", conn)
            cUpdate.ExecuteNonQuery()
            conn.Close()
        End If

        Dim strSQL As String

        ' if we want to process only new invoices, select only ones that were not processed
        If reprocess Then
            ' With reprocess the processed flag is ignored and every eligible invoice of the
            ' supplier is loaded.
            strSQL = "SELECT id, str_ocrdata, str_type_of_invoice, str_supplier_number, str_supplier_name, str_customer_number, str_invoice_number, str_organisation_number, str_profit_centre, int_constructionvat, dec_total, dec_vat_amount, str_invoice_date, str_due_date FROM supplierinvoice WITH (nolock) WHERE str_supplier_number = @supplierNumber AND int_status in (2, 3, 5, 6) AND int_exclude_for_training = 0"
        Else
            ' Without reprocess only invoices whose flag is NULL or 0 are loaded.
            strSQL = "SELECT id, str_ocrdata, str_type_of_invoice, str_supplier_number, str_supplier_name, str_customer_number, str_invoice_number, str_organisation_number, str_profit_centre, int_constructionvat, dec_total, dec_vat_amount, str_invoice_date, str_due_date FROM supplierinvoice WITH (nolock) WHERE (int_processed_for_training IS NULL OR int_processed_for_training = 0) AND str_supplier_number = @supplierNumber AND int_status in (2, 3, 5, 6) AND int_exclude_for_training = 0"
        End If

        Dim command_SRC As SqlCommand

        conn.Open()
        Try

        ' we loop through the invoices selected and put the data in to the data dictionaries ids, texts and targets
        command_SRC = New SqlCommand(strSQL, conn)
        command_SRC.Parameters.AddWithValue("@supplierNumber", If(strsupplierNumbr, String.Empty))

        Dim rdr As SqlDataReader = command_SRC.ExecuteReader()

        While rdr.Read()
            ' ids, texts and targets are never cleared, so loading the same invoice id twice on
            ' one instance throws from Dictionary.Add.
            ids.Add(rdr("id"))
            texts.Add(rdr("id"), preProcessOCRData(rdr("str_ocrdata")))
            ' DBNull.ToString returns an empty string, so a NULL column becomes "" rather than
            ' Nothing. Diversify relies on every one of these keys being present.
            targets.Add(rdr("id"), New Dictionary(Of String, String) From {
                    {"str_type_of_invoice", rdr("str_type_of_invoice").ToString},
                    {"str_supplier_number", rdr("str_supplier_number").ToString},
                    {"str_supplier_name", rdr("str_supplier_name").ToString},
                    {"str_customer_number", rdr("str_customer_number").ToString},
                    {"str_invoice_number", rdr("str_invoice_number").ToString},
                    {"str_organisation_number", rdr("str_organisation_number").ToString},
                    {"str_profit_centre", rdr("str_profit_centre").ToString},
                    {"int_constructionvat", rdr("int_constructionvat").ToString},
                    {"dec_total", rdr("dec_total").ToString},
                    {"dec_vat_amount", rdr("dec_vat_amount").ToString},
                    {"str_invoice_date", rdr("str_invoice_date").ToString},
                    {"str_due_date", rdr("str_due_date").ToString}
                })
        End While

        rdr.Close()

        Finally
            conn.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Replaces same strings with the {WORD}.
    ''' </summary>
    Private Sub ApplyDomainKnowledge()
        Try

            ' Longest values are replaced first, so a value that contains a shorter one becomes
            ' its key before the shorter value can break it up. domainDataDict must be set before
            ' Run; when it is Nothing this call throws, and the outer handler logs and rethrows.
            Dim invoiceValues = domainDataDict.OrderByDescending(Function(item) (item.Value.Length))


            ' texts is written inside the loop, and on .NET Framework assigning through a
            ' Dictionary indexer invalidates an open enumerator, so the loop walks a copy of the
            ' keys and values instead.
            Dim cpyDict As New Dictionary(Of Integer, String)()
            For Each elem In texts
                cpyDict.Add(elem.Key, elem.Value)
            Next

            For Each textItm In cpyDict

                For Each targetItm In invoiceValues
                    ' "\s*" also matches between characters, so every whitespace in the value is
                    ' removed, not only the trailing part. The pattern built below puts optional
                    ' whitespace back between each pair of characters.
                    Dim str_regexp As String = Regex.Replace(targetItm.Value, "\s*", "") ' also remove any whitespace that is at the end 


                    ' this loop replaces every symbol by regexp group (char | char to uppercase | char to lowercase)
                    ' it means that the name 'ELECTROLUX', being like '3LECTR0LUX', still wount be recocnized by OCR engine
                    Dim str_regexp_arr As String() = New String(str_regexp.Length - 1) {}
                    ' Example: "SOL1" becomes "[5|S]\s*[0|O|o]\s*L\s*[1|l|I]", so OCR swaps such
                    ' as 5 for S, 0 for O and 1 for l still match.
                    For i = 0 To str_regexp.Length - 1
                        Dim str_regexp_char As String = str_regexp(i)
                        Select Case str_regexp(i)
                            Case "1"c
                                str_regexp_char = "[1|l|I]"
                            Case "l"c
                                str_regexp_char = "[1|l|I]"
                            Case "5"c
                                str_regexp_char = "[5|S]"
                            Case "S"c
                                str_regexp_char = "[5|S]"
                            Case "0"c
                                str_regexp_char = "[0|O|o]"
                            Case "O"c
                                str_regexp_char = "[0|O|o]"
                            Case "o"c
                                str_regexp_char = "[0|O|o]"
                            Case Else
                                str_regexp_char = Regex.Escape(str_regexp(i))
                        End Select
                        str_regexp_arr(i) = str_regexp_char
                    Next

                    Dim str_regexp_str As String = String.Join("\s*", str_regexp_arr)
                    ' texts is re-read for every value, so later, shorter values see the
                    ' replacements already made by longer ones.
                    If texts(textItm.Key) IsNot Nothing Then
                        Try
                            ' Only ArgumentNullException is handled here. Any other regex error,
                            ' such as an invalid pattern, reaches the outer handler and ends the
                            ' run.
                            If Regex.IsMatch(texts(textItm.Key), str_regexp_str, RegexOptions.IgnoreCase) Then
                                texts(textItm.Key) = Regex.Replace(texts(textItm.Key), str_regexp_str, targetItm.Key, RegexOptions.IgnoreCase)
                            End If
                        Catch ex As ArgumentNullException
                            log(String.Format("ERROR - Diversifier: {0}", ex.Message))
                        End Try
                    End If
                Next

            Next

        Catch ex As Exception

            log($"Error in ApplyDomainKnowledge {ex.Message} - {ex.InnerException?.Message} - {ex.StackTrace}")
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Preprocesses the data and insert the data and tokens into supplierinvoice_gram
    ''' </summary>
    Public Sub ProcessOCRData(strsupplierNumbr As String)

        Dim sqlString As String

        Console.WriteLine("ProcessOCRData")
        conn.Open()
        Try


        ' Create list of static fields
        Dim staticFields As New List(Of String)
        staticFields.Add("str_organisation_number")
        staticFields.Add("str_bgiro")
        staticFields.Add("str_pgiro")
        staticFields.Add("str_telephone")
        staticFields.Add("str_telephone2")
        staticFields.Add("str_name")
        staticFields.Add("str_mailing_address")
        staticFields.Add("str_zipcode")
        staticFields.Add("str_city")
        staticFields.Add("str_mailing_address2")
        staticFields.Add("str_www")
        staticFields.Add("str_email")

        ' if we do reprocess we first have to delete the grams of this supplier
        If reprocess Then
            ' delete the grammatical data
            sqlString = "delete from supplierinvoice_gram where str_supplier_number = @supplierNumber"

            ' Deletes the gram rows of the supplier being processed only.
            Dim command As SqlCommand
            command = New SqlCommand(sqlString, conn)
            command.Parameters.AddWithValue("@supplierNumber", If(strsupplierNumbr, String.Empty))
            command.ExecuteNonQuery()
        End If

        Dim lstToken As New Dictionary(Of Integer, List(Of String))
        Dim lstTriGram As New Dictionary(Of Integer, List(Of String()))
        Dim lstPentaGram As New Dictionary(Of Integer, List(Of String()))
        Dim input = New Dictionary(Of String, Dictionary(Of Integer, Dictionary(Of String, Dictionary(Of String, List(Of String()))))) ' array[key = str_supplier_number[key = invoiceid[key = field[values = data[]]]]]
        Dim output = New Dictionary(Of String, Dictionary(Of Integer, Dictionary(Of String, Dictionary(Of String, List(Of String()))))) ' array[key = str_supplier_number[key = invoiceid[key = field[values = data[]]]]]

        ' in the module Data we create the diversification in the run of the module and put it in the target variable
        ' in this loop we process the OCR, tokenize, grammatically analyze and calculate ngrams (tri- and pentagrams)
        Dim taggedTexts As New Dictionary(Of Integer, String)
        For Each loopInvoiceData In texts

            Try
                ' A failure here is only logged, and processing of the invoice continues.
                Dim sqlUpdateDebuggData = "Update supplierinvoice set str_debug_data = str_debug_data + char(13) + char(10) + 'Transposed ocr data: ' + char(13) + char(10) + @ocrData where id = @invId"
                Dim cUpdateDebuggData As SqlCommand = New SqlCommand(sqlUpdateDebuggData, conn)
                cUpdateDebuggData.Parameters.AddWithValue("@ocrData", If(loopInvoiceData.Value, String.Empty))
                cUpdateDebuggData.Parameters.AddWithValue("@invId", loopInvoiceData.Key)
                cUpdateDebuggData.ExecuteNonQuery()
            Catch ex As Exception
                log("Error ProcessOCRData - sqlUpdateDebuggData: " + ex.Message)
            End Try


            Dim invoiceId = loopInvoiceData.Key
            Dim loopInvoiceText = loopInvoiceData.Value

            ' An invoice whose text is Nothing gets no tags, tokens or grams, and is never flagged
            ' as processed below.
            If Not IsNothing(loopInvoiceText) Then

                Dim tokens As New List(Of String)

                ' will hold the supplier number of current loop invoice
                Dim strSupplierNumber As String = targets(invoiceId)("str_supplier_number")


                ' output the target data
                Dim targetData = targets(invoiceId)


                ' Preprocess the extracted OCR-text - cleans the data 
                ' its first steps in normalizing the OCR-information
                ' then do some other clean up (combining thousands and so forth.) 
                loopInvoiceText = PreProcess(loopInvoiceText)

                ' Performs the dividification of the data, all data is transformed into a number of different representations 
                Dim targetDiversified = Diversify(targetData)

                ' The text was upper-cased by PreProcess before tagging and tokenizing. TagOCR
                ' logs its own exceptions and returns an empty string, which is then stored as the
                ' tagged text.
                Dim taggedText As String = TagOCR(loopInvoiceText, targetDiversified)

                taggedTexts.Add(invoiceId, taggedText)

                Try
                    Dim sqlUpdate As String = "UPDATE supplierinvoice SET str_tagged_ocrdata=@taggedOcrData WHERE id=@invId"
                    Dim cUpdate As SqlCommand = New SqlCommand(sqlUpdate, conn)
                    cUpdate.Parameters.AddWithValue("@taggedOcrData", taggedText)
                    cUpdate.Parameters.AddWithValue("@invId", invoiceId)
                    cUpdate.ExecuteNonQuery()
                Catch ex As Exception
                    log("Error ProcessOCRData - update str_tagged_ocrdata: " + ex.Message)
                End Try


                ' Tokenize the string
                ' splits string into words AND keeps numbers etc together
                tokens = Tokenize(loopInvoiceText)


                ' ********************** ER provider believes that it will add more insight to the data ************************
                ' Calculates Trigrams for the OCR Text
                Dim tri_gram = TriGram(tokens.ToArray)

                ' Calculates ngrams
                Dim pente_gram = NGram(tokens.ToArray, 5, 1)

                ' store all the generated data-structures in the global lists
                lstToken.Add(invoiceId, tokens)
                ' lstToken is keyed by the same invoice ids as input and output, and the loops
                ' below look tokens up by those ids.
                lstTriGram.Add(invoiceId, tri_gram)
                lstPentaGram.Add(invoiceId, pente_gram)

                ' ************************************************* GRAM processing *************************************************

                ' Analyze is returning an array between vector, the field it represents and the Trigram.
                Dim grams = Analyze(targetDiversified, tri_gram, True)
                ' Analyze compares tokens by exact, case-sensitive equality. The text was
                ' upper-cased before tokenizing, so only variants already in upper case, or
                ' without letters, can match.
                Dim gramspente = Analyze(targetDiversified, pente_gram, True)

                ' create array for invoice data data for the invoice number but only if it does not already exist
                If Not input.ContainsKey(strSupplierNumber) Then
                    ' The inner Add throws on a repeated invoice id. Ids are unique here because
                    ' they come from the keys of texts.
                    input.Add(strSupplierNumber, New Dictionary(Of Integer, Dictionary(Of String, Dictionary(Of String, List(Of String())))))
                End If
                ' add invoice data for each field, but only if does not already exist
                input(strSupplierNumber).Add(invoiceId, grams)


                ' create array for invoice data data for the invoice number but only if it does not already exist
                If Not output.ContainsKey(strSupplierNumber) Then
                    output.Add(strSupplierNumber, New Dictionary(Of Integer, Dictionary(Of String, Dictionary(Of String, List(Of String())))))
                End If
                ' add invoice data for each field, but only if does not already exist
                output(strSupplierNumber).Add(invoiceId, gramspente)

            End If
        Next

        Dim cList As New ArrayList


        For Each invoice In input
            Dim strsupplierNumber As String = invoice.Key

            For Each statistics In invoice.Value
                Dim strinvoiceId As Integer = statistics.Key

                For Each field In statistics.Value
                    Dim strField As String = field.Key
                    Dim strTokenList As ArrayList = New ArrayList

                    ' Transforms the list of ngrams to string.
                    Dim firstOccurapceOfDiv = field.Value.First()
                    ' Analyze gives each field exactly one inner key, so First() takes every ngram
                    ' found for the field. If none matched, the list is empty and an empty string
                    ' is stored. Example: {"ORDER", "str_invoice_number", "REF"} becomes
                    ' "ORDER}str_invoice_number}REF", and ngrams are separated by ";".
                    For Each elem In firstOccurapceOfDiv.Value
                        Dim s = String.Join("}", elem.ToArray())
                        strTokenList.Add(s)
                    Next

                    Dim strngram = String.Join(";", strTokenList.ToArray().Select(Function(x) x.ToString).ToArray)

                    ' ########################################### UPDATE OR INSERT NGRAM TO DB AND TABELL gramspente ############################################
                    Dim sqlUpdate As String
                    Dim sqlInsert As String
                    ' UPDATE
                    Dim rowsaffected As Integer = 0
                    ' Update-then-insert keyed on invoice, supplier, field, n and step. If the
                    ' update throws, rowsaffected stays 0 and an insert is attempted.
                    Try
                        sqlUpdate = "UPDATE supplierinvoice_gram SET " +
                                        "str_ngram = @ngram" +
                                        " WHERE " +
                                        "int_supplierinvoice = @invId" +
                                        " AND " +
                                        "str_supplier_number = @supplierNumber" +
                                        " AND " +
                                        "str_field = @field" +
                                        " AND " +
                                        "int_n = '3'" +
                                        " AND " +
                                        "int_step = '1'"
                        ' creates command object
                        Dim command As SqlCommand
                        command = New SqlCommand(sqlUpdate, conn)
                        command.Parameters.AddWithValue("@ngram", strngram)
                        command.Parameters.AddWithValue("@invId", strinvoiceId)
                        command.Parameters.AddWithValue("@supplierNumber", strsupplierNumber)
                        command.Parameters.AddWithValue("@field", strField)
                        ' executes UPDATE command
                        rowsaffected = command.ExecuteNonQuery
                    Catch ex As Exception
                        log("Error ProcessOCRData - tri-grams update str_ngram: " + ex.Message)
                    End Try
                    ' INSERT
                    If rowsaffected = 0 Then

                        ' if there is no record to update

                        ' insert record to database
                        Try
                            sqlInsert = "INSERT INTO supplierinvoice_gram (int_supplierinvoice, str_supplier_number, str_field, str_ngram, int_n, int_step)" +
                                "VALUES (" +
                                "@invId," +
                                "@supplierNumber," +
                                "@field," +
                                "@ngram," +
                                "'" & 3 & "'," +
                                "'" & 1 & "')"

                            ' creates command object
                            Dim command As SqlCommand
                            command = New SqlCommand(sqlInsert, conn)
                            command.Parameters.AddWithValue("@invId", strinvoiceId)
                            command.Parameters.AddWithValue("@supplierNumber", strsupplierNumber)
                            command.Parameters.AddWithValue("@field", strField)
                            command.Parameters.AddWithValue("@ngram", strngram)
                            ' executes INSERT command
                            command.ExecuteNonQuery()
                        Catch ex As Exception
                            log("Error ProcessOCRData - tri-grams insert supplierinvoice_gram: " + ex.Message)
                        End Try

                    End If
                    ' ########################################### UPDATE OR INSERT NGRAM TO DB AND TABELL gramspente ############################################

                    Dim strTokens As String = Nothing
                    Try
                        ' Creates a string-serialization of the tokens (for insert into the database)
                        Dim stream As New StringWriter()
                        Dim serializer As XmlSerializer

                        serializer = New XmlSerializer(GetType(List(Of String)))
                        serializer.Serialize(stream, lstToken(strinvoiceId))

                        strTokens = stream.ToString()
                    Catch ex As Exception
                        log("Error ProcessOCRData - tri-grams Serialize str_tokens: " + ex.Message)
                    End Try



                    ' updates the string-serialization of the tokens in the database
                    Dim sqlUpdateStringTokens As String
                    ' This runs once per field, so the same token XML and flag are written
                    ' repeatedly for one invoice. Only invoices that reach this point are flagged
                    ' as processed. If serialization failed, strTokens is Nothing and an empty
                    ' string is stored while the flag is still set.
                    Try
                        'Create the SQL update statement to update the tokens to a string

                        sqlUpdateStringTokens = "UPDATE supplierinvoice SET str_tokens = @tokens, int_processed_for_training = 1 WHERE id = @invId"

                        ' execute the update query
                        Dim cUpdateStringTokens As SqlCommand = New SqlCommand(sqlUpdateStringTokens, conn)
                        cUpdateStringTokens.Parameters.AddWithValue("@tokens", If(strTokens, String.Empty))
                        cUpdateStringTokens.Parameters.AddWithValue("@invId", strinvoiceId)
                        cUpdateStringTokens.ExecuteNonQuery()
                    Catch ex As Exception
                        log("Error ProcessOCRData - tri-grams update str_tokens: " + ex.Message)
                    End Try

                Next

            Next
        Next


        ' loop through each invoice and analyse the ngrams
        For Each invoice In output
            ' Progress output: "#" per supplier, "." per invoice.
            Console.Write("#")
            Dim strsupplierNumber As String = invoice.Key

            For Each statistics In invoice.Value
                Dim strinvoiceId As Integer = statistics.Key
                Console.Write(".")

                For Each field In statistics.Value
                    Dim strField As String = field.Key
                    Dim strTokenList As ArrayList = New ArrayList

                    ' Transforms the list of ngrams to string.
                    Dim firstOccurapceOfDiv = field.Value.First()
                    For Each elem In firstOccurapceOfDiv.Value
                        Dim s = String.Join("}", elem.ToArray())
                        strTokenList.Add(s)
                    Next

                    Dim strngram = String.Join(";", strTokenList.ToArray().Select(Function(x) x.ToString).ToArray)

                    ' ########################################### UPDATE OR INSERT NGRAM TO DB AND TABELL gramspente ############################################
                    Dim sqlUpdate As String
                    Dim sqlInsert As String
                    ' UPDATE
                    Dim rowsaffected As Integer = 0
                    Try
                        sqlUpdate = "UPDATE supplierinvoice_gram SET " +
                                        "str_ngram = @ngram" +
                                        " WHERE " +
                                        "int_supplierinvoice = @invId" +
                                        " AND " +
                                        "str_supplier_number = @supplierNumber" +
                                        " AND " +
                                        "str_field = @field" +
                                        " AND " +
                                        "int_n = '5'" +
                                        " AND " +
                                        "int_step = '2'"

                        ' creates command object
                        Dim command As SqlCommand
                        command = New SqlCommand(sqlUpdate, conn)
                        command.Parameters.AddWithValue("@ngram", strngram)
                        command.Parameters.AddWithValue("@invId", strinvoiceId)
                        command.Parameters.AddWithValue("@supplierNumber", strsupplierNumber)
                        command.Parameters.AddWithValue("@field", strField)
                        ' executes UPDATE command
                        rowsaffected = command.ExecuteNonQuery
                    Catch ex As Exception
                        log("Error ProcessOCRData - penta update str_ngram: " + ex.Message)
                    End Try

                    ' INSERT
                    If rowsaffected = 0 Then

                        ' if there is no record to update

                        ' insert record to database
                        Try
                            sqlInsert = "INSERT INTO supplierinvoice_gram (int_supplierinvoice, str_supplier_number, str_field, str_ngram, int_n, int_step) " +
                                "VALUES (" +
                                "@invId," +
                                "@supplierNumber," +
                                "@field," +
                                "@ngram," +
                                "'" & 5 & "'," +
                                "'" & 2 & "')"

                            ' creates command object
                            Dim command As SqlCommand
                            command = New SqlCommand(sqlInsert, conn)
                            command.Parameters.AddWithValue("@invId", strinvoiceId)
                            command.Parameters.AddWithValue("@supplierNumber", strsupplierNumber)
                            command.Parameters.AddWithValue("@field", strField)
                            command.Parameters.AddWithValue("@ngram", strngram)
                            ' executes INSERT command
                            command.ExecuteNonQuery()
                        Catch ex As Exception
                            log("Error ProcessOCRData - penta insert supplierinvoice_gram: " + ex.Message)
                        End Try

                    End If

                    ' ########################################### UPDATE OR INSERT NGRAM TO DB AND TABELL gramspente ############################################

                    ' updates the string-serialization of the tokens in the database
                    Dim sqlUpdateStringTokens As String
                    'Create the stringwriter to store the value

                    Dim stream2 As New StringWriter()
                    Dim serializer2 As XmlSerializer

                    Try
                        serializer2 = New XmlSerializer(GetType(List(Of String)))
                        serializer2.Serialize(stream2, lstToken(strinvoiceId))
                    Catch ex As Exception
                        log("Error ProcessOCRData - penta serialize str_tokens: " + ex.Message)
                    End Try


                    ' If Serialize threw, the writer holds whatever was written so far, possibly
                    ' nothing, and that is stored with the flag set.
                    Dim strTokens = stream2.ToString()

                    'Create the SQL update statement to update the tokens to a string
                    Try
                        sqlUpdateStringTokens = "UPDATE supplierinvoice SET str_tokens = @tokens, int_processed_for_training = 1 WHERE id = @invId"

                        ' execute the update query
                        Dim cUpdateStringTokens As SqlCommand = New SqlCommand(sqlUpdateStringTokens, conn)
                        cUpdateStringTokens.Parameters.AddWithValue("@tokens", If(strTokens, String.Empty))
                        cUpdateStringTokens.Parameters.AddWithValue("@invId", strinvoiceId)
                        cUpdateStringTokens.ExecuteNonQuery()
                    Catch ex As Exception
                        log("Error ProcessOCRData - penta update str_tokens: " + ex.Message)
                    End Try

                Next

            Next


        Next


        ' Logged whenever the loops finish. Individual write failures above are only logged and do
        ' not stop the run.
        log("ProcessOCRData completed with no errors")
        Finally
            conn.Close()
        End Try


    End Sub


    ''' <summary>
    '''  Searches for the the found fields and adds tag HTML as entities 
    ''' </summary>
    ''' <returns>The whole input text with the found values tagged like <mongodb>mongodb</mongodb> </returns>
    Private Function TagOCR(text As String, target_div As Dictionary(Of String, String())) As String
        Try

            Dim newText As String = text

            ' Tags added for one field are already in newText when later fields are searched.
            For Each item As KeyValuePair(Of String, String()) In target_div

                Dim invoice_field As String = item.Key

                ' Variants are tried longest first. The first variant with any match ends the
                ' search for this field.
                For Each token As String In item.Value.OrderByDescending(Function(i) i.Length)

                    ' Variants of two characters or fewer are never searched.
                    If token.Length > 2 Then
                        Dim found_fields As List(Of KeyValuePair(Of Integer, Integer)) = FuzzyFind(token, newText)

                        ' FuzzyFind positions refer to newText as it was before this variant's
                        ' tags were added. Each inserted tag pair shifts everything after it, so
                        ' tagcorrection adds up the tag lengths. Example: for dec_total,
                        ' "<dec_total>" is 11 characters and "</dec_total>" 12, so each later
                        ' match moves 23 characters to the right.
                        Dim tagcorrection As Integer = 0
                        For Each res As KeyValuePair(Of Integer, Integer) In found_fields

                            Dim search_res As String = newText.Substring(res.Key + tagcorrection, res.Value)
                            Dim splitted_search_res() As String = Regex.Split(search_res, "\s+")
                            ' A match without whitespace is wrapped whole. A match spanning
                            ' several words gets _start on the first word, _cont on the middle
                            ' ones and _end on the last, so each word still carries its own tag
                            ' after the whitespace split below.
                            If (splitted_search_res.Count = 1) Then

                                Dim str_before As String = If(res.Key = 0, "", newText.Substring(0, res.Key + tagcorrection))
                                Dim start_tag As String = "<" + invoice_field + ">"
                                Dim end_tag As String = "</" + invoice_field + ">"
                                Dim str_after As String = newText.Substring(res.Key + tagcorrection + res.Value)
                                newText = String.Format("{0}{1}{2}{3}{4}", str_before, start_tag, search_res, end_tag, str_after)

                                tagcorrection += start_tag.Length + end_tag.Length
                            Else
                                Dim counterSymbol As Integer = 0
                                For i = 0 To splitted_search_res.Count - 1
                                    Dim str_before As String = ""
                                    Dim start_tag As String = ""
                                    Dim end_tag As String = ""
                                    Dim str_after As String = ""
                                    If i = 0 Then
                                        str_before = If(res.Key = 0, "", newText.Substring(0, res.Key + tagcorrection + counterSymbol))
                                        start_tag = "<" + invoice_field + "_start>"
                                        end_tag = "</" + invoice_field + "_start>"
                                        str_after = newText.Substring(res.Key + tagcorrection + counterSymbol + splitted_search_res(i).Length)

                                        ' counterSymbol moves past the word and one separator
                                        ' character, which assumes a single separator between the
                                        ' matched words.
                                        counterSymbol = counterSymbol + (splitted_search_res(i).Length + 1)

                                    ElseIf i = splitted_search_res.Count - 1 Then
                                        str_before = newText.Substring(0, res.Key + tagcorrection + counterSymbol)
                                        start_tag = "<" + invoice_field + "_end>"
                                        end_tag = "</" + invoice_field + "_end>"
                                        str_after = newText.Substring(res.Key + counterSymbol + tagcorrection + splitted_search_res(i).Length)
                                    ElseIf i < splitted_search_res.Count - 1 Then
                                        str_before = newText.Substring(0, res.Key + tagcorrection + counterSymbol)
                                        start_tag = "<" + invoice_field + "_cont>"
                                        end_tag = "</" + invoice_field + "_cont>"
                                        str_after = newText.Substring(res.Key + tagcorrection + counterSymbol + splitted_search_res(i).Length)

                                        counterSymbol = counterSymbol + (splitted_search_res(i).Length + 1)
                                    End If
                                    newText = String.Format("{0}{1}{2}{3}{4}", str_before, start_tag, splitted_search_res(i), end_tag, str_after)
                                    ' Tags inserted for earlier words of this same match also
                                    ' shift the following words, so tagcorrection grows inside
                                    ' this loop as well.
                                    tagcorrection += start_tag.Length + end_tag.Length
                                Next
                            End If
                        Next
                        If found_fields.Count > 0 Then
                            Exit For 'we found the best match and stop the current token looping to not break other found fields
                            'Example fault: found first string string like BOX number (and break) but also missing date in another string that is larger and would give a better score (both fields are the same width).
                        End If
                    End If

                    Dim found_fields_old As MatchCollection = Regex.Matches(text, "\s" & Regex.Escape(token) & "\s")

                Next


            Next

            ' <neutral>-tagging of the OCR document
            ' voices the OCR text with <neutral>-tag which would decrease the weight of these data                          
            Dim split_string() As String = Regex.Split(newText, "\s+")

            ' The text is re-split on whitespace and rejoined with single spaces, so line breaks
            ' are lost in the result. Any word that starts with "<" and contains ">" counts as
            ' tagged; every other word gets <neutral>.
            For i As Integer = 0 To split_string.GetUpperBound(0)
                Dim s = split_string(i)

                ' sets the <neutral>-tag if word does not have a tag
                If Not Regex.IsMatch(s, "^<.*>.*$") Then
                    split_string(i) = "<neutral>" + s + "</neutral>"
                End If
            Next

            Dim ret As String = String.Join(" ", split_string)

            Return ret

        Catch ex As Exception
            log("Error TagOCR: " + ex.Message)
        End Try

        ' Any exception inside is logged and returns an empty string.
        Return String.Empty
    End Function


    ''' <summary>
    ''' Returns list of positions where the chars in needle are matched in haystack
    ''' </summary>
    ''' <param name="needle"></param>
    ''' <param name="haystack"></param>
    ''' <returns></returns>
    Public Shared Function FuzzyFind(needle As String, haystack As String) As List(Of KeyValuePair(Of Integer, Integer))
        ' convert haystack and needle both to uppercase, and goodbye to problems with case, can replace with toLower of course.
        needle = needle.ToUpper
        haystack = haystack.ToUpper

        Dim positions As New List(Of KeyValuePair(Of Integer, Integer))
        Dim idxHaystack As Integer = 0  ' current index in haystack that we are looking at..
        Dim idxNeedle As Integer = 0    ' current index in needle that we are looking at..
        Dim index As Integer

        Do

            ' needle must have at least two characters, because the scan compares against
            ' needle(idxNeedle + 1). TagOCR only passes longer ones.
            index = haystack.IndexOf(needle(idxNeedle), idxHaystack)
            If index = -1 Then Exit Do
            ' Stays at the end when the scan reaches the last character without a result.
            idxHaystack = haystack.Length

            ' Only the space character is skipped. A tab or line break between two characters ends
            ' the attempt.
            For j As Integer = index + 1 To haystack.Length - 1

                ' if the current character is whitespace we just move on and wait for the next character..
                If Not haystack(j) = " " Then

                    If (haystack(j) = needle(idxNeedle + 1)) Then
                        idxNeedle += 1

                        If idxNeedle >= needle.Length - 1 Then
                            ' Each hit is (start, length), and the length includes skipped spaces.
                            ' Example: "ABC" in "X A BC" gives (2, 4), covering "A BC".
                            positions.Add(New KeyValuePair(Of Integer, Integer)(index, j - index + 1))

                            ' memory part, reset stuff and start from the beginning..
                            idxNeedle = 0
                            idxHaystack = j + 1
                            Exit For
                        End If
                    Else
                        ' hmmm, they are not equal, reset all variables and start from the beginning again..

                        idxNeedle = 0
                        ' After a mismatch the search resumes one character after where the
                        ' attempt began.
                        idxHaystack = index + 1
                        Exit For
                    End If

                End If
            Next

        Loop While idxNeedle < needle.Length - 2 And idxHaystack < haystack.Length And Not index = -1

        ' if we found all characters in the specified order, we end up with a collection of results to return..
        Return positions
    End Function

    ''' <summary>
    ''' Creates training and test data sets after the code from the creator of natura ML 
    ''' </summary>
    ''' <param name="distribution">Distribution how many percent of the data should be in the training-set</param>
    Public Sub CreateTrainingAndTestData(distribution As Decimal, strSupplierNumber As String)
        ' These locals shadow the fields, so the loaded rows only reach the _Training and _Test
        ' dictionaries.
        Dim texts As New Dictionary(Of Integer, String)
        Dim targets As New Dictionary(Of Integer, Dictionary(Of String, String))

        conn.Open()
        Try

        ' At most 20 invoices, newest first, and only those already flagged as processed.
        ' str_ocrdata is used raw, without preProcessOCRData.
        Dim strSQL As String = "SELECT top 20 id, str_ocrdata, str_type_of_invoice, str_supplier_number, str_supplier_name, str_customer_number, str_invoice_number, str_organisation_number, str_profit_centre, int_constructionvat, dec_total, dec_vat_amount, str_invoice_date, str_due_date FROM supplierinvoice WITH (nolock) WHERE int_processed_for_training = 1 AND int_status >= 2 AND str_supplier_number = @supplierNumber AND int_exclude_for_training = 0 order by time_created desc"
        Dim command_SRC As New SqlCommand(strSQL, conn)
        command_SRC.Parameters.AddWithValue("@supplierNumber", If(strSupplierNumber, String.Empty))
        Dim rdr As SqlDataReader = command_SRC.ExecuteReader()

        While rdr.Read()
            texts.Add(rdr("id"), rdr("str_ocrdata"))
            targets.Add(rdr("id"), New Dictionary(Of String, String) From {
                {"str_type_of_invoice", rdr("str_type_of_invoice").ToString},
                {"str_supplier_number", rdr("str_supplier_number").ToString},
                {"str_supplier_name", rdr("str_supplier_name").ToString},
                {"str_customer_number", rdr("str_customer_number").ToString},
                {"str_invoice_number", rdr("str_invoice_number").ToString},
                {"str_organisation_number", rdr("str_organisation_number").ToString},
                {"str_profit_centre", rdr("str_profit_centre").ToString},
                {"int_constructionvat", rdr("int_constructionvat").ToString},
                {"dec_total", rdr("dec_total").ToString},
                {"dec_vat_amount", rdr("dec_vat_amount").ToString},
                {"str_invoice_date", rdr("str_invoice_date").ToString},
                {"str_due_date", rdr("str_due_date").ToString}
            })
        End While


        rdr.Close()


        ' Splits dictionary to training and test
        Dim splitIndex As Decimal = Math.Floor(texts.Count * distribution)

        ' distribution is a fraction. Example: 20 rows with 0.8 give splitIndex 16, so 16 rows go
        ' to training and 4 to test. A value of 1 or more puts every row in training. Rows are
        ' assigned in the order the dictionary enumerates them. The _Training and _Test
        ' dictionaries are never cleared, so an id repeated across calls throws.
        Dim i As Integer = 0
        For Each row In texts
            If (i < splitIndex) Then
                texts_Training.Add(row.Key, row.Value)
                targets_Training.Add(row.Key, targets(row.Key))
            Else
                texts_Test.Add(row.Key, row.Value)
                targets_Test.Add(row.Key, targets(row.Key))
            End If
            i += 1
        Next

        Finally
            conn.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Converts the text to upper case and removes all escaped newlines (\n)
    ''' </summary>
    Public Function PreProcess(text As String) As String
        Return Regex.Replace(text.ToUpper, "\\n", "")
    End Function


    ''' <summary>
    ''' Returns all trigrams in a list of tokens
    ''' </summary>
    Public Function TriGram(tokens As String()) As List(Of String())
        Dim tri_grams As New List(Of String())
        ' Fewer than three tokens give no trigrams; n tokens give n - 2. Example: 5 tokens give 3
        ' trigrams.
        For i = 0 To (tokens.GetUpperBound(0) - 2)
            tri_grams.Add({tokens(i), tokens(i + 1), tokens(i + 2)})
        Next
        Return tri_grams
    End Function

    ''' <summary>
    ''' Returns all ngrams in a list of tokens
    ''' </summary>
    Public Function NGram(tokens As String(), n As Integer, s As Integer) As List(Of String())
        'assumes 1 <= i <= N - (n + (n-1)(s-1)) + 1

        Dim n_grams As New List(Of String())
        ' Each ngram spans (n - 1) * s + 1 tokens, so counter is the last start index. Example: 7
        ' tokens with n = 5 and s = 1 give counter 6 - 5 + 1 = 2, so starts 0 to 2 and three
        ' ngrams. With fewer tokens than the span, counter is negative and the list stays empty.
        Dim counter As Integer = (tokens.GetUpperBound(0) - (n + (n - 1) * (s - 1))) + 1

        For i = 0 To counter
            Dim l As New List(Of String)
            For j = 0 To (n - 1)
                l.Add(tokens(i + (j * s)))
            Next
            n_grams.Add(l.ToArray)
        Next

        Return n_grams
    End Function


    ''' <summary>
    ''' Expands a dictionary of invoice fields and values with its ocr-alternatives
    ''' </summary>
    ''' <param name="target">The dictionary of different invoice fields to find and diversify</param>
    ''' <returns>The diversified output in a dictionary with the field as key and an array of diversified values</returns>
    Private Function Diversify(target As Dictionary(Of String, String)) As Dictionary(Of String, String())
        Dim res As New Dictionary(Of String, String())

        For Each item In header

            ' target must contain every header key, or the lookup throws. LoadData supplies all
            ' twelve.
            Dim num As String = target(item.Key)
            Dim field As String = item.Key
            Dim type As String = item.Value(0)

            If type = "decimal" Then
                '1 234, 00
                '          12 345 678.00
                '1234.00
                Dim match = Regex.Match(num, "(\d*)([,\.])(\d*)")
                ' Only the first separator splits the value. Example: "1234567.50" gives group 1
                ' "1234567" and group 3 "50". A value with neither "," nor "." leaves the groups
                ' empty, so the variants reduce to ",", ".", " " and "".
                Dim divWithThousandSpaceComma = ""
                Dim divWithThousandSpaceDot = ""
                Dim divWithThousandSpaceSpace = ""
                ' Grouped forms are built only when the integer part has more than three digits.
                ' Example: "1234567" gives "1.234.567", "1,234,567" and "1 234 567".
                If (match.Groups(1).Value.ToString.Length > 3) Then
                    ' int to List of Characters
                    Dim divString = match.Groups(1).Value.ToString

                    ' to monitor the indexes
                    Dim i = 0

                    ' loop from last character to first character
                    For pos = divString.Length To 1 Step -1

                        ' adding bottom up character from string
                        divWithThousandSpaceComma = divString(pos - 1) & divWithThousandSpaceComma
                        divWithThousandSpaceDot = divString(pos - 1) & divWithThousandSpaceDot
                        divWithThousandSpaceSpace = divString(pos - 1) & divWithThousandSpaceSpace

                        ' for every third loop that is not the last character in the sting: add '.', 
                        If ((i = 2) And (pos > 1)) Then
                            ' divWithThousandSpaceComma receives "." separators and is paired with
                            ' a "," decimal mark, and divWithThousandSpaceDot the other way round.
                            ' Example: "1.234.567,50" and "1,234,567.50". The last, space-grouped
                            ' variant has no decimals.
                            divWithThousandSpaceComma = "." & divWithThousandSpaceComma
                            divWithThousandSpaceDot = "," & divWithThousandSpaceDot
                            divWithThousandSpaceSpace = " " & divWithThousandSpaceSpace

                            i = 0
                        Else
                            i = i + 1
                        End If
                    Next
                    ' just add the different number expresss
                    res.Add(field, {
                             match.Groups(1).Value + "," + match.Groups(3).Value,
                             match.Groups(1).Value + "." + match.Groups(3).Value,
                             match.Groups(1).Value + " " + match.Groups(3).Value,
                             match.Groups(1).Value,
                             divWithThousandSpaceComma + "," + match.Groups(3).Value,
                             divWithThousandSpaceDot + "." + match.Groups(3).Value,
                             divWithThousandSpaceComma + " ," + match.Groups(3).Value,
                             divWithThousandSpaceDot + " ." + match.Groups(3).Value,
                             divWithThousandSpaceComma.Replace(".", " ") + "," + match.Groups(3).Value,
                             divWithThousandSpaceDot.Replace(",", " ") + "." + match.Groups(3).Value,
                             divWithThousandSpaceSpace
                             })
                Else
                    ' just add the different number expresss
                    res.Add(field, {
                           match.Groups(1).Value + "," + match.Groups(3).Value,
                           match.Groups(1).Value + "." + match.Groups(3).Value,
                           match.Groups(1).Value + " " + match.Groups(3).Value,
                           match.Groups(1).Value
                           })
                End If
            ElseIf type = "date" AndAlso Regex.IsMatch(num, "(\d{2})(\d{2})-(\d{2})-(\d{2})") Then
                ' The groups are the century, the two-digit year, the month and the day of a
                ' CCYY-MM-DD value. Variants that use only group 2 carry a two-digit year.
                Dim match = Regex.Match(num, "(\d{2})(\d{2})-(\d{2})-(\d{2})")

                Dim month As String = match.Groups(3).Value
                ' MonthName converts the month text to Integer and returns the current culture's
                ' month name. Values not in that form take the last branch and keep only their
                ' raw value.
                Dim monthLongEn As String = MonthName(month, False)
                Dim monthShortEn As String = MonthName(month, True)

                Dim day As String = ""
                ' The leading zero is dropped for the day variants, so "05" gives "5".
                If match.Groups(4).Value(0) = "0" Then
                    day = match.Groups(4).Value(1)
                Else
                    day = match.Groups(4).Value
                End If

                res.Add(field, {
                        match.Groups(1).Value + match.Groups(2).Value + "-" + match.Groups(3).Value + "-" + match.Groups(4).Value,
                        match.Groups(4).Value + "-" + match.Groups(3).Value + "-" + match.Groups(1).Value + match.Groups(2).Value,
                        match.Groups(1).Value + match.Groups(2).Value + ":" + match.Groups(3).Value + ":" + match.Groups(4).Value,
                        match.Groups(4).Value + ":" + match.Groups(3).Value + ":" + match.Groups(1).Value + match.Groups(2).Value,
                        match.Groups(1).Value + match.Groups(2).Value + "." + match.Groups(3).Value + "." + match.Groups(4).Value,
                        match.Groups(1).Value + match.Groups(2).Value + match.Groups(3).Value + match.Groups(4).Value,
                        match.Groups(4).Value + "." + match.Groups(3).Value + "." + match.Groups(1).Value + match.Groups(2).Value,
                        match.Groups(2).Value + "/" + match.Groups(3).Value + "/" + match.Groups(4).Value,
                        match.Groups(4).Value + "/" + match.Groups(3).Value + "/" + match.Groups(2).Value,
                        match.Groups(2).Value + "." + match.Groups(3).Value + "." + match.Groups(4).Value,
                        match.Groups(4).Value + "." + match.Groups(3).Value + "." + match.Groups(2).Value,
                        match.Groups(2).Value + match.Groups(3).Value + match.Groups(4).Value,
                        match.Groups(2).Value + "-" + match.Groups(3).Value + "-" + match.Groups(4).Value,
                        match.Groups(4).Value + match.Groups(3).Value + match.Groups(2).Value,
                        match.Groups(2).Value + " " + match.Groups(3).Value + " " + match.Groups(4).Value,
                        match.Groups(4).Value + " " + match.Groups(3).Value + " " + match.Groups(2).Value,
                        match.Groups(4).Value + " " + monthLongEn + " " + match.Groups(2).Value,
                        match.Groups(4).Value + " " + monthLongEn + " " + match.Groups(1).Value + match.Groups(2).Value,
                        match.Groups(4).Value + " " + monthShortEn + " " + match.Groups(2).Value,
                        match.Groups(4).Value + " " + monthShortEn + " " + match.Groups(1).Value + match.Groups(2).Value,
                        day + " " + monthLongEn + " " + match.Groups(2).Value,
                        day + " " + monthLongEn + " " + match.Groups(1).Value + match.Groups(2).Value,
                        day + " " + monthShortEn + " " + match.Groups(2).Value,
                        day + " " + monthShortEn + " " + match.Groups(1).Value + match.Groups(2).Value,
                        match.Groups(4).Value + " " + monthLongEn.ToUpper + " " + match.Groups(2).Value,
                        match.Groups(4).Value + " " + monthLongEn.ToUpper + " " + match.Groups(1).Value + match.Groups(2).Value,
                        match.Groups(4).Value + " " + monthShortEn.ToUpper + " " + match.Groups(2).Value,
                        match.Groups(4).Value + " " + monthShortEn.ToUpper + " " + match.Groups(1).Value + match.Groups(2).Value,
                        day + " " + monthLongEn.ToUpper + " " + match.Groups(2).Value,
                        day + " " + monthLongEn.ToUpper + " " + match.Groups(1).Value + match.Groups(2).Value,
                        day + " " + monthShortEn.ToUpper + " " + match.Groups(2).Value,
                        day + " " + monthShortEn.ToUpper + " " + match.Groups(1).Value + match.Groups(2).Value,
                        match.Groups(4).Value + " " + monthLongEn.ToUpper.Substring(0, 1) + monthLongEn.ToLower.Substring(1) + " " + match.Groups(2).Value,
                        match.Groups(4).Value + " " + monthLongEn.ToUpper.Substring(0, 1) + monthLongEn.ToLower.Substring(1) + " " + match.Groups(1).Value + match.Groups(2).Value,
                        match.Groups(4).Value + " " + monthLongEn.ToUpper.Substring(0, 1) + monthShortEn.ToLower.Substring(1) + " " + match.Groups(2).Value,
                        match.Groups(4).Value + " " + monthLongEn.ToUpper.Substring(0, 1) + monthShortEn.ToLower.Substring(1) + " " + match.Groups(1).Value + match.Groups(2).Value,
                        day + " " + monthLongEn.ToUpper.Substring(0, 1) + monthLongEn.ToLower.Substring(1) + " " + match.Groups(2).Value,
                        day + " " + monthLongEn.ToUpper.Substring(0, 1) + monthLongEn.ToLower.Substring(1) + " " + match.Groups(1).Value + match.Groups(2).Value,
                        day + " " + monthLongEn.ToUpper.Substring(0, 1) + monthShortEn.ToLower.Substring(1) + " " + match.Groups(2).Value,
                        day + " " + monthLongEn.ToUpper.Substring(0, 1) + monthShortEn.ToLower.Substring(1) + " " + match.Groups(1).Value + match.Groups(2).Value
                         })
            ElseIf type = "invoiceNumber" Then
                ' Example: "1234567" also gives "12345 - 67" and "1234 - 567". Values of five
                ' characters or fewer are kept as they are.
                If num.Length > 5 Then
                    res.Add(field, {
                        num,
                        num.Substring(0, 5) + " - " + num.Substring(5),
                        num.Substring(0, 4) + " - " + num.Substring(4)
                    })
                Else
                    res.Add(field, {
                        num
                    })
                End If
            Else
                ' Integer and string fields get only their raw value.
                res.Add(field, {
                    num
                })
            End If

        Next

        Return res
    End Function

    ''' <summary>
    ''' 	Frequency analysis in how many documents does a diverted value occur
    ''' </summary>
    ''' <param name="target">The dictionary of diversified values and their field</param>
    ''' <param name="tgs">The ngrams to analyse</param>
    ''' <param name="templatize">Whether to templatize or not</param>
    ''' <returns>The result is a dictionary of invoice fields as keys with diversified values and their ngrams as values</returns>
    Private Function Analyze(target As Dictionary(Of String, String()), tgs As List(Of String()), templatize As Boolean) As Dictionary(Of String, Dictionary(Of String, List(Of String())))
        Dim res As New Dictionary(Of String, Dictionary(Of String, List(Of String())))

        For Each item In target
            ' str_type_of_invoice never gets ngrams, so it never appears in supplierinvoice_gram.
            If item.Key <> "str_type_of_invoice" Then
                ' type holds the first diversified value, not a type name. The ngrams of every
                ' variant are collected under that one key, which the ProcessOCRData loops read
                ' back with First().
                Dim type As String = item.Value(0)
                For Each diversified_val In item.Value
                    If Not res.ContainsKey(item.Key) Then
                        res.Add(item.Key, New Dictionary(Of String, List(Of String())))
                    End If
                    If Not res(item.Key).ContainsKey(type) Then
                        res(item.Key).Add(type, New List(Of String()))
                    End If

                    For Each t In tgs
                        ' Clone leaves the shared ngram arrays unchanged, because the same ngram
                        ' is tested for every field and variant.
                        Dim cpyArr() As String = t.Clone
                        If cpyArr.Contains(diversified_val) Then
                            If templatize Then
                                ' Only the first occurrence is replaced by the field name. An
                                ' ngram containing two variants is added once per variant.
                                cpyArr(Array.IndexOf(cpyArr, diversified_val)) = item.Key
                            End If
                            res(item.Key)(type).Add(cpyArr)
                        End If
                    Next
                Next
            End If
        Next

        Return res
    End Function


    ''' <summary>
    ''' Tokenizes the text based on custom rules optimized for invoices
    ''' </summary>
    ''' <param name="text">The text to tokenize</param>
    ''' <returns>List of tokens</returns>
    Public Shared Function Tokenize(text As String) As List(Of String)
        Dim res As New List(Of String)

        Dim pattern As String = "\d{1,3}([,\. ]?\d{3})* 00(?:\s)|[0-9Il]{1,3}([,\. ]?[0-9Il]{3})*([,\.])\d{2}(?:\s)|[A-Öa-ö0-9_\-\?\(\)\&%\+\.\#:"",;\*']+"
        Dim tokens As MatchCollection = Regex.Matches(text, pattern)
        For Each token As Match In tokens
            res.Add(token.ToString.Trim)
        Next

        Return res
    End Function

    ''' <summary>
    ''' Logs each field with its variants, then returns the same lines joined with line breaks.
    ''' </summary>
    Private Function CompileDiversivierToLog(res As Dictionary(Of String, String())) As String

        Dim strLogData As String = ""

        Dim lst As New List(Of String)
        For Each item As KeyValuePair(Of String, String()) In res
            lst.Add(String.Format("({0}, {1})", item.Key, String.Join(", ", item.Value)))
        Next

        log("RESULT OF DIVERSIFIER")
        strLogData = strLogData + "RESULT OF DIVERSIFIER" + vbNewLine

        For Each s In lst
            strLogData = strLogData + s + vbNewLine
            log(s)
        Next

        Return strLogData
    End Function

End Class

End Namespace
