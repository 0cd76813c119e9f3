' Builds, stores and applies per-supplier word counts taken from invoice n-gram rows in SQL
' Server. Update reads the unprocessed supplierinvoice_gram rows for one supplier and the training
' invoice ids, counts the words in each field's n-grams into modelBySupplier, marks those rows
' processed, and merges the counts into indexBySupplier as lists sorted by count. Save writes
' indexBySupplier to supplierinvoice_model as one delimited string per supplier. Load, which the
' parameterless constructor runs, parses those strings back. ProcessInvoice and GetValueFromNGrams
' turn an invoice's tokens into trigrams that hold frequent words and narrow them to candidate
' values.
Imports System.Text.RegularExpressions
Imports System.Web.Script.Serialization
Imports System.IO
Imports System.Xml.Serialization
Imports System.Data.SqlClient

Public Class Model_Old
    ''' <summary>
    ''' Maps a field name to a type name and a regex. The keys are dropped from the word counts in
    ''' CreateModelBySupplier, and the regex is the filter GetValueFromNGrams applies. ".+" accepts
    ''' any non-empty text.
    ''' </summary>
    Dim header As New Dictionary(Of String, String()) From {
        {"str_type_of_invoice", {"string", ".+"}},
        {"str_supplier_number", {"string", ".+"}},
        {"str_supplier_name", {"string", ".+"}},
        {"str_customer_number", {"string", ".+"}},
        {"str_invoice_number", {"string", ".+"}},
        {"str_organisation_number", {"string", ".+"}},
        {"str_profit_centre", {"string", ".+"}},
        {"int_constructionvat", {"integer", ".+"}},
        {"dec_total", {"decimal", ".+"}},
        {"dec_vat_amount", {"decimal", ".+"}},
        {"str_invoice_date", {"date", "^\d{4}-\d{2}-\d{2}$"}},
        {"str_due_date", {"date", "^\d{4}-\d{2}-\d{2}$"}}
    }
    ''' <summary>
    ''' These shared connections are used by the four-argument constructor, TestModel (conn) and
    ''' Save (conn2). CreateModelBySupplier and Load open their own connections.
    ''' </summary>
    Dim conn As New System.Data.SqlClient.SqlConnection(MelroroCommon.dsn)
    Dim conn2 As New System.Data.SqlClient.SqlConnection(MelroroCommon.dsn)
    ''' <summary>
    ''' After New() this stays Nothing, so a later Update throws on trainingIds.Count inside
    ''' CreateModelBySupplier and comes back as the wrapped "model update" exception.
    ''' </summary>
    Dim trainingIds As Dictionary(Of Integer, String).KeyCollection
    Public model As Dictionary(Of String, Dictionary(Of String, Integer))
    ''' <summary>
    ''' Nested as supplier number, then "field-n-step" key, then word, then count. Each
    ''' CreateModelBySupplier call replaces the whole map.
    ''' </summary>
    Public modelBySupplier As Dictionary(Of String, Dictionary(Of String, Dictionary(Of String, Integer)))
    Public index As Dictionary(Of String, List(Of KeyValuePair(Of String, Integer)))
    ''' <summary>
    ''' Nested as supplier, then "field-n-step" key, then a word/count list sorted by count, highest
    ''' first. Save persists this map and Load restores it.
    ''' </summary>
    Public indexBySupplier As Dictionary(Of String, Dictionary(Of String, List(Of KeyValuePair(Of String, Integer))))
    Dim reprocess As Boolean
    ''' <summary>
    ''' Starts from the persisted index. modelBySupplier and trainingIds stay unset.
    ''' </summary>
    Public Sub New()
        Load()
    End Sub
    ''' <summary>
    ''' Opening and closing conn here makes an unreachable server or a bad connection string fail at
    ''' construction. Load is not called, so indexBySupplier starts empty and a later Save writes
    ''' only the suppliers updated through this instance.
    ''' </summary>
    Public Sub New(ids As Dictionary(Of Integer, String).KeyCollection, bySupplier As Boolean, reprocessArg As Boolean, inMemory As Boolean)
        conn.Open()
        conn.Close()
        reprocess = reprocessArg
        trainingIds = ids
        modelBySupplier = New Dictionary(Of String, Dictionary(Of String, Dictionary(Of String, Integer)))
        indexBySupplier = New Dictionary(Of String, Dictionary(Of String, List(Of KeyValuePair(Of String, Integer))))
    End Sub
    ''' <summary>
    ''' Returns the ids, as strings, of the invoices whose gram rows were read.
    ''' CreateModelBySupplier must run first, because createIndexBySupplier merges the
    ''' modelBySupplier it leaves behind.
    ''' </summary>
    Public Function Update(str_supplier_number As String) As List(Of String)
        Dim startTime = DateTime.Now
        Try
            Update = CreateModelBySupplier(str_supplier_number)
            createIndexBySupplier(str_supplier_number)
        Catch e As Exception
            Throw New Exception("Supplierinvoice NER model update with supplier number " & str_supplier_number & " ERROR", e)
        End Try

    End Function
    ''' <summary>
    ''' The windows overlap by two tokens and each trigram is a new array: a b c d gives {a,b,c} and
    ''' {b,c,d}.
    ''' </summary>
    Public Function TriGram(tokens As String()) As List(Of String())
        Dim trigrams As New List(Of String())
        ' The last start index is the upper bound minus 2. Six tokens (upper bound 5) therefore
        ' give trigrams starting at 0 to 3, and fewer than three tokens give an empty list.
        For i As Integer = 0 To tokens.GetUpperBound(0) - 2
            trigrams.Add({tokens(i), tokens(i + 1), tokens(i + 2)})
        Next
        Return trigrams
    End Function
    ''' <summary>
    ''' For each distinct field, the method counts words from the unprocessed training rows of one
    ''' supplier, marks those rows processed, then replaces modelBySupplier with the result.
    ''' </summary>
    Private Function CreateModelBySupplier(str_supplier_number As String) As List(Of String)
        ' This local shadows the public model field. The result reaches modelBySupplier, not
        ' model.
        Dim model As New Dictionary(Of String, Dictionary(Of String, Dictionary(Of String, Integer)))
        ' Two connections are needed because readerEvaluator keeps conn busy while conn2 runs the
        ' trainer reader and the update. A SqlConnection without multiple active result sets
        ' cannot run another command while a reader is open.
        Dim conn As New System.Data.SqlClient.SqlConnection(MelroroCommon.dsn)
        Dim conn2 As New System.Data.SqlClient.SqlConnection(MelroroCommon.dsn)
        conn.Open()
        conn2.Open()
        Dim processed As New List(Of String)

        Try
            Dim queryTopInvoicer As String = "select str_supplier_number, COUNT(*) as c from supplierinvoice WITH (NOLOCK) WHERE str_supplier_number IS NOT NULL group by str_supplier_number order by c desc"
            Dim lstInvoiceSuppliers = New SqlCommand(queryTopInvoicer, conn)
            Dim readerQueryTopInvoicer = lstInvoiceSuppliers.ExecuteReader()
            Dim lstSuppliers As New List(Of String)
            While readerQueryTopInvoicer.Read
                If CInt(readerQueryTopInvoicer("c")) >= 1 Then
                    lstSuppliers.Add(readerQueryTopInvoicer("str_supplier_number").ToString)
                End If
            End While
            ' The reader must be closed before conn runs the field query below, or ExecuteReader
            ' on the same connection fails.
            readerQueryTopInvoicer.Close()
            Dim query As String = "SELECT DISTINCT str_field FROM supplierinvoice_gram WITH (NOLOCK)"
            Dim cmdEvaluator As SqlCommand
            Dim readerEvaluator, readerTrainer As Data.SqlClient.SqlDataReader
            Dim querytrainer As String
            cmdEvaluator = New SqlCommand(query, conn)
            readerEvaluator = cmdEvaluator.ExecuteReader()
            While readerEvaluator.Read()
                Dim strField = readerEvaluator("str_field")
                ' trainingIds is inlined as a comma list; an empty collection gives "in (NULL)",
                ' which matches no row. The four-argument constructor is the only shown code that
                ' sets it.
                querytrainer = "SELECT int_supplierinvoice, str_supplier_number, str_ngram, int_n, int_step FROM supplierinvoice_gram WITH (NOLOCK) WHERE str_field=@fieldParam AND str_supplier_number = @supplierNumberParam AND (int_processed IS NULL OR int_processed = 0) and int_supplierinvoice in (" & If(trainingIds.Count = 0, "NULL", String.Join(",", trainingIds)) & ")"
                Dim cmdTrainer As New System.Data.SqlClient.SqlCommand(querytrainer, conn2)
                cmdTrainer.Parameters.AddWithValue("@fieldParam", strField)
                ' Binding String.Empty keeps the parameter supplied when the supplier number is
                ' Nothing. Such a call then matches only rows whose supplier number is empty.
                cmdTrainer.Parameters.AddWithValue("@supplierNumberParam", If(str_supplier_number, String.Empty))
                readerTrainer = cmdTrainer.ExecuteReader()
                While readerTrainer.Read()

                    ' Each invoice id is recorded once, however many fields or rows it appears in.
                    If Not processed.Contains(readerTrainer("int_supplierinvoice")) Then
                        processed.Add(readerTrainer("int_supplierinvoice"))
                    End If

                    ' The row's supplier equals the parameter, so model ends with at most this one
                    ' supplier key.
                    Dim key1 As String = readerTrainer("str_supplier_number")
                    Dim nValue = readerTrainer("int_n")
                    Dim stepValue = readerTrainer("int_step")
                    ' Field "dec_total" with n 3 and step 1 gives the key "dec_total-3-1".
                    Dim key2 As String = strField & "-" & nValue & "-" & stepValue
                    If Not model.ContainsKey(key1) Then
                        model.Add(key1, New Dictionary(Of String, Dictionary(Of String, Integer)))
                    End If
                    If Not model(key1).ContainsKey(key2) Then
                        model(key1).Add(key2, New Dictionary(Of String, Integer))
                    End If
                    Dim tokens = Split(readerTrainer("str_ngram"), ";")
                    ' Words are runs of characters other than '}', ';', space and '*'. For
                    ' example, "Att;betala;*" yields "Att" and "betala".
                    Dim matchesNGram = Regex.Matches(readerTrainer("str_ngram"), "[^}; \*]+")
                    For Each m In matchesNGram
                        Dim w = m.ToString
                        ' One-character words and words equal to a header key, such as
                        ' "dec_total", are not counted. Every other word adds 1 per occurrence, so
                        ' "betala" in two rows counts 2.
                        If Not (w.Length = 1 Or header.Keys.Contains(w)) Then
                            If Not model(key1)(key2).ContainsKey(w) Then
                                model(key1)(key2).Add(w, 1)
                            Else
                                model(key1)(key2)(w) += 1
                            End If
                        End If
                    Next

                End While
                readerTrainer.Close()
                ' Marks the rows read above, so a later update counts only rows added since.
                Dim queryUpdate = "update supplierinvoice_gram set int_processed = 1 where str_field=@fieldParam and str_supplier_number = @supplierNumberParam and int_supplierinvoice in (" & If(trainingIds.Count = 0, "NULL", String.Join(",", trainingIds)) & ")"
                Dim cmdUpdate = New SqlCommand(queryUpdate, conn2)
                cmdUpdate.Parameters.AddWithValue("@fieldParam", strField)
                cmdUpdate.Parameters.AddWithValue("@supplierNumberParam", If(str_supplier_number, String.Empty))
                ' The update runs even when the trainer query returned no rows.
                cmdUpdate.ExecuteNonQuery()
            End While
            readerEvaluator.Close()


            ' Counts held here for other suppliers are dropped. Their merged totals remain in
            ' indexBySupplier. If no rows were read, the map is empty and createIndexBySupplier
            ' changes nothing.
            modelBySupplier = model


            conn.Close()
            conn2.Close()

        Catch e As Exception
            Throw New Exception("Supplierinvoice NER model CreateModelBySupplier Error", e)
        Finally
            conn.Close()
            conn2.Close()
        End Try
        Return processed
    End Function
    ''' <summary>
    ''' Walks every supplier in modelBySupplier, not just the one named by the parameter. Fields
    ''' present in the index but absent from the new model keep their stored lists.
    ''' </summary>
    Private Sub createIndexBySupplier(str_supplier_number As String)
        Dim key As String = ""
        Dim wcount As Integer = 0
        Dim ecount As Integer = 0
        For Each tmpSupplierModel In modelBySupplier
            Dim strSupplier = tmpSupplierModel.Key
            Dim supplierModel = tmpSupplierModel.Value
            key = strSupplier & ": "
            For Each tmpModelField In supplierModel
                key &= tmpModelField.Key & ":: "
                If Not indexBySupplier.ContainsKey(strSupplier) Then
                    indexBySupplier.Add(strSupplier, New Dictionary(Of String, List(Of KeyValuePair(Of String, Integer))))
                End If
                If Not indexBySupplier(strSupplier).ContainsKey(tmpModelField.Key) Then
                    indexBySupplier(strSupplier).Add(tmpModelField.Key, New List(Of KeyValuePair(Of String, Integer)))
                End If
                ' entry2 is the same dictionary object held in modelBySupplier, so the merge below
                ' also turns modelBySupplier's counts into totals.
                Dim entry2 = tmpModelField.Value
                'SYNC PART
                If indexBySupplier(strSupplier)(tmpModelField.Key).Count > 0 Then
                    ' Merges the counts already in indexBySupplier into the fresh model counts,
                    ' e.g. stored "Total" 4 plus new "Total" 2 gives 6. The trainer query reads only
                    ' rows not yet processed, so no row is counted twice.
                    For Each e In indexBySupplier(strSupplier)(tmpModelField.Key)
                        If entry2.ContainsKey(e.Key) Then
                            entry2(e.Key) += e.Value
                        Else
                            entry2.Add(e.Key, e.Value)

                        End If
                        wcount += 1
                        ecount += 1
                    Next
                End If
                ' The counts are copied to a list and sorted descending. List.Sort is unstable, so
                ' ties have no fixed order: {Total 6, Att 6, Summa 2} puts Total and Att first, in
                ' either order, then Summa.
                Dim indexSupplier = entry2.ToList()
                indexSupplier.Sort(Function(firstPair, secondPair)
                                       Return secondPair.Value.CompareTo(firstPair.Value)
                                   End Function)
                indexBySupplier(strSupplier)(tmpModelField.Key) = indexSupplier
                key &= ecount & "; "
            Next
        Next
    End Sub
    ''' <summary>
    ''' The argument must be an XML-serialized List(Of String). XmlSerializer throws
    ''' InvalidOperationException on malformed input.
    ''' </summary>
    Public Function ProcessInvoice(tokens As String) As Dictionary(Of String, List(Of String()))
        Dim tmp As New Dictionary(Of String, List(Of String()))
        Dim x As String = tokens
        Dim sr As New StringReader(x)
        Dim deserializer As New XmlSerializer(GetType(List(Of String)))
        Dim tokenList As List(Of String) = deserializer.Deserialize(sr)

        Dim ngrams As List(Of String()) = TriGram(tokenList.ToArray())
        ' For each key in index, the result gets every trigram that holds, as a whole token, a
        ' word whose count is above 100. A count of 101 qualifies and 100 does not. A trigram
        ' holding two such words is added twice, and keys with no match still get an empty list.
        For Each m In index
            Dim sup As String = m.Key
            If Not tmp.ContainsKey(sup) Then
                tmp.Add(sup, New List(Of String()))
            End If

            Dim inms = m.Value
            For Each nm In inms
                If nm.Value > 100 Then
                    Dim flt As String = nm.Key
                    Dim x2 = From item In ngrams
                                Where item.Contains(flt)
                                Select item
                    tmp(sup).AddRange(x2.ToList())
                End If
            Next

        Next
        Return tmp
    End Function
    ''' <summary>
    ''' str_index separates fields with ChrW(28), a field key from its pairs with ChrW(29), pairs
    ''' with ChrW(30), and a word from its count with ChrW(31). "dec_total-3-1", ChrW(29), "Total",
    ''' ChrW(31), "6" gives that field the single pair Total 6.
    ''' </summary>
    Public Sub Load()
        Dim tmpIndexBySupplier As New Dictionary(Of String, Dictionary(Of String, List(Of KeyValuePair(Of String, Integer))))
        Dim conn As New System.Data.SqlClient.SqlConnection(MelroroCommon.dsn)
        conn.Open()
        Try
        Dim cmd = New SqlCommand("SELECT * FROM supplierinvoice_model WITH (NOLOCK)", conn)
        Dim reader = cmd.ExecuteReader()
        While reader.Read()
            Dim supplierId = reader("str_supplier_id")
            ' Several rows with the same supplier id merge into one entry, and their pairs are
            ' appended to the same field lists.
            If Not tmpIndexBySupplier.ContainsKey(supplierId) Then
                tmpIndexBySupplier.Add(supplierId, New Dictionary(Of String, List(Of KeyValuePair(Of String, Integer))))
            End If
            Dim fields As String() = reader("str_index").split(ChrW(28))
            For Each tmpField In fields.ToList()
                Dim content = tmpField.Split(ChrW(29))
                Dim key = content(0)
                If Not tmpIndexBySupplier(supplierId).ContainsKey(key) Then
                    tmpIndexBySupplier(supplierId).Add(key, New List(Of KeyValuePair(Of String, Integer)))
                End If
                Dim values As String = content(1)
                ' A field with nothing after ChrW(29) keeps an empty list. A field without
                ' ChrW(29) makes content(1) throw, and a non-numeric count makes CInt throw.
                If values <> "" Then
                    Dim pack = values.Split(ChrW(30))
                    For Each p In pack.ToList()
                        Dim cnt = p.Split(ChrW(31))
                        tmpIndexBySupplier(supplierId)(key).Add(New KeyValuePair(Of String, Integer)(cnt(0).ToString(), CInt(cnt(1))))
                    Next
                End If


            Next
        End While
        ' The index is replaced only after every row parses, so an exception leaves the previous
        ' index in place.
        indexBySupplier = tmpIndexBySupplier
        reader.Close()
        Finally
            conn.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Writes each supplier in indexBySupplier in the exact format Load reads, one upsert per
    ''' supplier. Rows of suppliers not in memory are left as they are.
    ''' </summary>
    Public Sub Save()
        conn2.Open()
        Try
        Dim supplier As String = ""
        For Each supplierModel In indexBySupplier
            supplier = supplierModel.Key
            Dim vectors As New List(Of String)
            For Each fieldPair In supplierModel.Value
                Dim packOfVectors As String = fieldPair.Key.ToString() & ChrW(29)
                Dim vector As New List(Of String)
                For Each pair In fieldPair.Value
                    vector.Add(String.Format("{0}{1}{2}", pair.Key.ToString(), ChrW(31), pair.Value.ToString()))
                Next
                packOfVectors = packOfVectors & String.Join(ChrW(30), vector.ToArray())
                vectors.Add(packOfVectors)
            Next
            Dim vectorString As String = String.Join(ChrW(28), vectors.ToArray())
            ' If a row for the supplier exists it is overwritten, otherwise one is inserted, so
            ' repeated saves keep a single row per supplier.
            Dim str As String = "IF EXISTS (SELECT * FROM supplierinvoice_model WITH (NOLOCK) WHERE str_supplier_id=@supplierIdParam) UPDATE supplierinvoice_model SET str_index=@indexParam WHERE str_supplier_id=@supplierIdParam ELSE INSERT INTO supplierinvoice_model (str_supplier_id, str_index) VALUES (@supplierIdParam,@indexParam)"
            Dim cmd As New SqlCommand(str, conn2)
            cmd.Parameters.AddWithValue("@supplierIdParam", supplier.ToString())
            cmd.Parameters.AddWithValue("@indexParam", vectorString)
            cmd.ExecuteNonQuery()
        Next
        Finally
            conn2.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Runs the OCR text of each listed invoice through Invoice_old.ProcessBySupplier with the
    ''' given model, keeping the first invoice per id. The function returns an empty string.
    ''' </summary>
    Public Function TestModel(ids As Dictionary(Of Integer, String).KeyCollection, ByRef model As Model_Old) As String
        Dim invoices As New Dictionary(Of Integer, Invoice_old)
        conn.Open()
        ' Each id is quoted and compared as text in the IN list.
        Dim query As String = "SELECT * FROM supplierinvoice WITH (NOLOCK) WHERE id IN ('" & String.Join("','", ids.ToArray().Select(Function(x) x.ToString).ToArray()) & "')"
        Dim cmd As New SqlCommand(query, conn)
        Dim reader = cmd.ExecuteReader()

        While reader.Read()
            Dim ocr As String = reader("str_ocrdata")
            Dim invoice As New Invoice_old(ocr, False)
            invoice.ProcessBySupplier(model, reader("str_supplier_number"))
            Dim id = reader("id")
            If Not invoices.ContainsKey(id) Then
                invoices.Add(id, invoice)
            End If
            Dim tmpDictForReview As New Dictionary(Of String, String)
            tmpDictForReview.Add("str_type_of_invoice", reader("str_type_of_invoice").ToString())
            tmpDictForReview.Add("str_supplier_name", reader("str_supplier_name").ToString())
            tmpDictForReview.Add("str_customer_number", reader("str_customer_number").ToString())
            tmpDictForReview.Add("str_invoice_number", reader("str_invoice_number").ToString())
            tmpDictForReview.Add("str_organisation_number", reader("str_organisation_number").ToString())
            tmpDictForReview.Add("str_profit_centre", reader("str_profit_centre").ToString())
            tmpDictForReview.Add("int_constructionvat", reader("int_constructionvat").ToString())
            tmpDictForReview.Add("dec_total", reader("dec_total").ToString())
            tmpDictForReview.Add("dec_vat_amount", reader("dec_vat_amount").ToString())
            tmpDictForReview.Add("str_invoice_date", reader("str_invoice_date").ToString())
            tmpDictForReview.Add("str_due_date", reader("str_due_date").ToString())
            tmpDictForReview.Add("str_supplier_number", Nothing)
            For Each x In invoice.RecoveredAttributes
            Next
        End While
        reader.Close()
        conn.Close()
        Dim posResultEvaluator As New Dictionary(Of String, Integer())
        posResultEvaluator.Add("str_invoice_number", {0, 0})
        posResultEvaluator.Add("str_organisation_number", {0, 0})
        posResultEvaluator.Add("dec_total", {0, 0})
        posResultEvaluator.Add("dec_vat_amount", {0, 0})
        posResultEvaluator.Add("str_invoice_date", {0, 0})
        posResultEvaluator.Add("str_due_date", {0, 0})
        Dim tmpResult As New Dictionary(Of Integer, KeyValuePair(Of String, String))
        Return String.Empty
    End Function
    ''' <summary>
    ''' Keeps the tokens common to the trigrams in turn: {a,b,c} then {b,c,d} leaves b and c. When
    ''' the intersection empties, the next trigram restarts it. An unknown field throws
    ''' KeyNotFoundException, and an empty ngrams list returns one empty array.
    ''' </summary>
    Public Function GetValueFromNGrams(field As String, ngrams As List(Of String())) As List(Of String())

        Dim header = Me.header(field)
        Dim mylist As String() = {}
        For Each trigram As String() In ngrams
            If mylist.Count = 0 Then
                mylist = trigram.ToArray()
            Else
                mylist = (From item In mylist
                                Where trigram.Contains(item)
                                Select item).ToArray()
            End If
        Next
        ' The field's regex is applied only when more than one token survives, so a single
        ' survivor is returned unchecked.
        If mylist.Count > 1 Then
            mylist = (From item In mylist
                Where Regex.Match(item, header(1)).Success
                Select item).ToArray()
        End If
        Return New List(Of String())({mylist})
    End Function
    ''' <summary>
    ''' Overloads with this signature hides Object.ToString only for calls through a Model_Old
    ''' reference. The model {"A": {x 1, y 2}} gives "A= x: 1y: 2;".
    ''' </summary>
    Public Overloads Function ToString() As String
        Dim out As String = ""
        For Each m In model
            Dim key As String = ""
            For Each item In m.Value
                key &= String.Format("{0}: {1}", item.Key, item.Value)
            Next
            out &= String.Format("{0}= {1};", m.Key, key)
        Next
        Return out
    End Function
    ''' <summary>
    ''' Formats each entry of model and index as "key= word: count" with no separator between pairs.
    ''' </summary>
    Public Sub ToLog()

        For Each m In model
            Dim key As String = m.Key & "= "
            For Each item In m.Value
                key &= String.Format("{0}: {1}", item.Key, item.Value)
            Next

        Next
        For Each m In index

            Dim key As String = m.Key & "= "
            For Each item In m.Value

                key &= String.Format("{0}: {1}", item.Key, item.Value)
            Next

        Next
    End Sub
    Public Sub ToLogBySupplier(id As String)
        For Each supplierModel In indexBySupplier
            Dim supplier As String = supplierModel.Key
            ' This condition means the id is empty or equals the supplier. Because VB string
            ' comparison treats Nothing as "", an empty or Nothing id selects every supplier.
            If Not (id <> "" And id <> supplier) Then
                For Each fieldPair In supplierModel.Value
                    Dim key As String = fieldPair.Key & "= "
                    For Each item In fieldPair.Value
                        key &= String.Format("{0}: {1}", item.Key, item.Value)
                    Next
                Next
            End If
        Next
    End Sub
End Class
