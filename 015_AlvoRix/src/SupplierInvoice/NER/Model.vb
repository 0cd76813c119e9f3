' Counts, for each supplier, how often tokens appear in stored n-gram rows of training invoices,
' and keeps these counts as a frequency-ranked index that is saved to and loaded from the
' database. Update reads unprocessed rows for one supplier from supplierinvoice_gram, counts
' tokens into modelBySupplier and marks the rows processed. CreateIndexBySupplier then adds those
' counts to indexBySupplier. Save writes indexBySupplier to supplierinvoice_model as text
' delimited by control characters, and Load reads the same layout back. ProcessInvoice and
' GetValueFromNGrams use an index to select trigrams of an invoice's tokens that contain frequent
' tokens and to narrow them down to a value.
Imports System.Net.Http
Imports System.Xml.Serialization
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions
Namespace SupplierInvoice.NER
Public Class Model
    Dim dsn As String
    Dim log As Action(Of String)
    Dim logNoNewline As Action(Of String)
    Dim toSQLint As Func(Of String, Integer)
    Dim toSQLstr As Func(Of String, String)
    Dim moneyToDecimal As Func(Of String, Decimal)
    Dim numbers As Func(Of String, String)
    Dim validDate As Func(Of String, Boolean)
    Dim luhn10 As Func(Of String, Boolean)
    ''' <summary>
    ''' Maps each invoice field name to a type name and a regex. GetValueFromNGrams uses the regex
    ''' to filter candidates, and CreateModelBySupplier never counts a token that equals one of
    ''' these keys.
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
    Dim conn As SqlConnection
    Dim conn2 As SqlConnection
    ''' <summary>
    ''' Invoice ids used for training; CreateModelBySupplier only reads and marks gram rows whose
    ''' int_supplierinvoice is in this set.
    ''' </summary>
    Dim trainingIds As Dictionary(Of Integer, String).KeyCollection
    Public model As Dictionary(Of String, Dictionary(Of String, Integer))
    ''' <summary>
    ''' Supplier number, then a "field-n-step" key, then token, then occurrence count, for the rows
    ''' read in the latest Update.
    ''' </summary>
    Public modelBySupplier As Dictionary(Of String, Dictionary(Of String, Dictionary(Of String, Integer)))
    Public index As Dictionary(Of String, List(Of KeyValuePair(Of String, Integer)))
    ''' <summary>
    ''' Same keys as modelBySupplier, but each list holds the accumulated counts sorted from highest
    ''' to lowest; this is the structure that Save and Load persist.
    ''' </summary>
    Public indexBySupplier As Dictionary(Of String, Dictionary(Of String, List(Of KeyValuePair(Of String, Integer))))
    Dim reprocess As Boolean
    Public Sub New()
        Load()
    End Sub
    ''' <summary>
    ''' The delegates and logging actions are only stored here and passed on to Invoice in
    ''' TestModel; the connection test makes a bad dsn fail at construction time.
    ''' </summary>
    Public Sub New(ids As Dictionary(Of Integer, String).KeyCollection, bySupplier As Boolean, reprocessArg As Boolean, inMemory As Boolean, dsnArg As String, toSqlintArg As Func(Of String, Integer), tosqlstrarg As Func(Of String, String), moneytodecimalarg As Func(Of String, Decimal), numbersArg As Func(Of String, String), validDAteArg As Func(Of String, Boolean), luhn10Arg As Func(Of String, Boolean), logArg As Action(Of String), logNoNewLineArg As Action(Of String))
        dsn = dsnArg
        toSQLint = toSqlintArg
        toSQLstr = tosqlstrarg
        moneyToDecimal = moneytodecimalarg
        numbers = numbersArg
        validDate = validDAteArg
        luhn10 = luhn10Arg
        log = logArg
        logNoNewline = lognonewlinearg
        conn = New SqlConnection(dsn)
        conn2 = New SqlConnection(dsn)
        ' conn is only tried here; TestModel opens it, and Save opens conn2.
        conn.Open()
        conn.Close()
        reprocess = reprocessArg
        trainingIds = ids
        modelBySupplier = New Dictionary(Of String, Dictionary(Of String, Dictionary(Of String, Integer)))
        indexBySupplier = New Dictionary(Of String, Dictionary(Of String, List(Of KeyValuePair(Of String, Integer))))
    End Sub
    ''' <summary>
    ''' The order matters: CreateIndexBySupplier reads the modelBySupplier that
    ''' CreateModelBySupplier has just assigned. The return value is the distinct invoice ids whose
    ''' rows were counted, and any failure is rethrown with the supplier number in the message.
    ''' </summary>
    Public Function Update(str_supplier_number As String) As List(Of String)
        Dim d1 As DateTime = DateTime.Now
        Try
            Dim listIds As List(Of String) = CreateModelBySupplier(str_supplier_number)
            CreateIndexBySupplier(str_supplier_number)
            Return listIds
        Catch ex As Exception
            Throw New Exception("Supplierinvoice NER model update with supplier number " & str_supplier_number & " ERROR", ex)
        End Try
    End Function
    ''' <summary>
    ''' Builds a sliding window of three consecutive tokens, e.g. five tokens give {0,1,2}, {1,2,3},
    ''' {2,3,4}; fewer than three tokens, including an empty array, give an empty list.
    ''' </summary>
    Public Function TriGram(tokens() As String) As List(Of String())
        Dim trigramList As New List(Of String())
        ' for n-3, so that gen3 rem nth element is less than n
        For i = 0 To tokens.GetUpperBound(0) - 2
            trigramList.Add({tokens(i), tokens(i + 1), tokens(i + 2)})
        Next
        Return trigramList
    End Function
    ''' <summary>
    ''' Two connections are needed because the reader on c stays open while c2 runs a query and an
    ''' update for each field, and a connection without MARS allows only one open reader.
    ''' </summary>
    Private Function CreateModelBySupplier(str_supplier_number As String) As List(Of String)
        Dim modelBySupplier As New Dictionary(Of String, Dictionary(Of String, Dictionary(Of String, Integer)))
        Dim c As New SqlConnection(dsn)
        Dim c2 As New SqlConnection(dsn)
        c.Open()
        c2.Open()
        Dim crudeListOfIds As New List(Of String)
        Try
            Dim sql As String = "SELECT DISTINCT str_field FROM supplierinvoice_gram WITH (NOLOCK)"
            Dim cmd As New SqlCommand(sql, c)
            Dim rdr As SqlDataReader = cmd.ExecuteReader()
            While rdr.Read
                Dim field = rdr("str_field")
                ' trainingIds is joined into the IN list; when it is empty the list becomes IN
                ' (NULL), which matches no row, so nothing is counted or marked.
                Dim sql2 As String = "SELECT int_supplierinvoice, str_supplier_number, str_ngram, int_n, int_step FROM supplierinvoice_gram WITH (NOLOCK)" _
                                        & " WHERE str_field=@field AND str_supplier_number = @supplierNumber AND (int_processed IS NULL OR int_processed = 0) and int_supplierinvoice in (" & If(trainingIds.Count = 0, "NULL", String.Join(",", trainingIds)) & ")"
                Dim cmd2 As New SqlCommand(sql2, c2)
                cmd2.Parameters.AddWithValue("@field", field.ToString())
                ' A Nothing supplier number is sent as an empty string.
                cmd2.Parameters.AddWithValue("@supplierNumber", If(str_supplier_number, String.Empty))
                Dim rdr2 As SqlDataReader = cmd2.ExecuteReader()
                While rdr2.Read
                    If Not crudeListOfIds.Contains(rdr2("int_supplierinvoice")) Then crudeListOfIds.Add(rdr2("int_supplierinvoice"))
                    Dim suppliernr As String = rdr2("str_supplier_number")
                    Dim n As Object = rdr2("int_n") 'rem n of ngram
                    Dim [step] As Object = rdr2("int_step")
                    ' Groups counts by field, n-gram size and step, e.g. field dec_total with n=3
                    ' and step 1 gives "dec_total-3-1".
                    Dim key As String = field & "-" & n & "-" & [step]
                    If Not modelBySupplier.ContainsKey(suppliernr) Then modelBySupplier.Add(suppliernr, New Dictionary(Of String, Dictionary(Of String, Integer)))
                    If Not modelBySupplier(suppliernr).ContainsKey(key) Then modelBySupplier(suppliernr).Add(key, New Dictionary(Of String, Integer))
                    Dim ngrams = Split(rdr2("str_ngram"), ";")
                    ' Tokens are runs without '}', ';', space or '*', so "12.50;SEK *Total" yields
                    ' 12.50, SEK and Total.
                    Dim matches As MatchCollection = Regex.Matches(rdr2("str_ngram"), "[^}; \*]+")
                    For Each aMatch As Object In matches
                        Dim ngram As String = aMatch.ToString
                        ' Single-character tokens and tokens that equal a header field name are
                        ' not counted.
                        If Not (ngram.Length = 1 Or header.Keys.Contains(ngram)) Then
                            If Not modelBySupplier(suppliernr)(key).ContainsKey(ngram) Then
                                modelBySupplier(suppliernr)(key).Add(ngram, 1)
                            Else
                                modelBySupplier(suppliernr)(key)(ngram) += 1
                            End If
                        End If
                    Next
                End While
                rdr2.Close()
                ' Only the rows read above are marked processed, so a later update on this model
                ' counts just the rows added since and merges them into the index.
                Dim q3 As String = "update supplierinvoice_gram set int_processed = 1 where str_field=@field and str_supplier_number = @supplierNumber and int_supplierinvoice in (" & If(trainingIds.Count = 0, "NULL", String.Join(",", trainingIds)) & ")"
                Dim cmd3 As New SqlCommand(q3, c2)
                cmd3.Parameters.AddWithValue("@field", field.ToString())
                cmd3.Parameters.AddWithValue("@supplierNumber", If(str_supplier_number, String.Empty))
                cmd3.ExecuteNonQuery()
            End While
            rdr.Close()
            ' Replaces the whole field, so only the supplier of this call is left in
            ' modelBySupplier; data from earlier calls survives only in indexBySupplier.
            Me.modelBySupplier = modelBySupplier
            c.Close()
            c2.Close()
        Catch ex As Exception
            Throw New Exception("Supplierinvoice NER model CreateModelBySupplier Error", ex)
        Finally
            c.Close()
            c2.Close()
        End Try
        Return crudeListOfIds

    End Function
    ''' <summary>
    ''' Works only on the suppliers and keys in the fresh modelBySupplier; index keys that are not
    ''' in it keep their old lists as they are.
    ''' </summary>
    Private Sub CreateIndexBySupplier(str_supplier_number As String)
        Dim text As String = ""
        Dim counter As Integer = 0
        Dim counter2 As Integer = 0
        For Each kvp As KeyValuePair(Of String, Dictionary(Of String, Dictionary(Of String, Integer))) In modelBySupplier
            Dim supplier As String = kvp.Key
            Dim sDict As Dictionary(Of String, Dictionary(Of String, Integer)) = kvp.Value
            text = supplier & ": "
            For Each kvp1 As KeyValuePair(Of String, Dictionary(Of String, Integer)) In sDict
                text &= kvp1.Key & ":: "
                If Not indexBySupplier.ContainsKey(supplier) Then indexBySupplier.Add(supplier, New Dictionary(Of String, List(Of KeyValuePair(Of String, Integer))))
                If Not indexBySupplier(supplier).ContainsKey(kvp1.Key) Then indexBySupplier(supplier).Add(kvp1.Key, New List(Of KeyValuePair(Of String, Integer)))
                Dim subDict As Dictionary(Of String, Integer) = kvp1.Value
                ' Existing totals are added into the new counts in place, so the model's inner
                ' dictionary ends up holding the merged totals. For example, an old ("SEK",5) plus
                ' a new ("SEK",2) gives 7, and an old token missing from the new counts is carried
                ' over with its old value.
                If indexBySupplier(supplier)(kvp1.Key).Count > 0 Then
                    For Each kvp2 As KeyValuePair(Of String, Integer) In indexBySupplier(supplier)(kvp1.Key)
                        If subDict.ContainsKey(kvp2.Key) Then
                            subDict(kvp2.Key) += kvp2.Value
                        Else
                            subDict.Add(kvp2.Key, kvp2.Value)
                        End If
                        counter += 1
                        counter2 += 1
                    Next
                End If
                Dim list As List(Of KeyValuePair(Of String, Integer)) = subDict.ToList
                ' Comparing second to first sorts by count in descending order; List.Sort is not
                ' stable, so tokens with equal counts can come out in any order.
                list.Sort(Function(firstPair, secondPair)
                              Return secondPair.Value.CompareTo(firstPair.Value)
                          End Function)
                indexBySupplier(supplier)(kvp1.Key) = list
                text &= counter2 & "; "
            Next
        Next
    End Sub
    ''' <summary>
    ''' tokens must be the XML that XmlSerializer produces for a List(Of String). Each key of index
    ''' collects every trigram that contains a token counted more than 100 times under that key.
    ''' </summary>
    Public Function ProcessInvoice(tokens As String) As Dictionary(Of String, List(Of String()))
        Dim res As New Dictionary(Of String, List(Of String()))
        Dim reader As New System.IO.StringReader(tokens)
        Dim serial As New XmlSerializer(GetType(List(Of String)))
        Dim res2 As List(Of String) = serial.Deserialize(reader)
        Dim trgrms As List(Of String()) = TriGram(res2.ToArray)
        For Each kvp As KeyValuePair(Of String, List(Of KeyValuePair(Of String, Integer))) In index
            Dim field As String = kvp.Key
            If Not res.ContainsKey(field) Then res.Add(field, New List(Of String()))
            Dim list As List(Of KeyValuePair(Of String, Integer)) = kvp.Value
            For Each kvp2 As KeyValuePair(Of String, Integer) In list
                If kvp2.Value > 100 Then
                    Dim onegram = kvp2.Key
                    ' A trigram is matched if the token is at any of its three positions, and one
                    ' trigram is added once for each frequent token it contains, so duplicates are
                    ' possible.
                    Dim res3 = trgrms.Select(Function(item) item).Where(Function(item) item.Contains(onegram)).ToList
                    res(field).AddRange(res3)
                End If
            Next
        Next
        Return res
    End Function
    ''' <summary>
    ''' Builds a new dictionary from every supplierinvoice_model row and assigns it to the field
    ''' only after all rows are parsed, so a parse error leaves the old indexBySupplier in place.
    ''' </summary>
    Public Sub Load()
        Dim indexBySupplier As New Dictionary(Of String, Dictionary(Of String, List(Of KeyValuePair(Of String, Integer))))
        Dim c As New SqlConnection(dsn)
        c.Open()
        Try
        Dim cmd As New SqlCommand("SELECT * FROM supplierinvoice_model WITH (NOLOCK)", c)
        Dim rdr As SqlDataReader = cmd.ExecuteReader()
        While rdr.Read
            Dim supplierid As Object = rdr("str_supplier_id")
            If Not indexBySupplier.ContainsKey(supplierid) Then indexBySupplier.Add(supplierid, New Dictionary(Of String, List(Of KeyValuePair(Of String, Integer))))
            ' Layout of str_index: key entries are separated by char 28, each entry is key, char
            ' 29, then token-count pairs separated by char 30, each pair being token, char 31,
            ' count; e.g. "dec_total-3-1" GS "SEK" US "7" RS "kr" US "3".
            Dim index As String() = rdr("str_index").split(Chr(28))
            For Each item As String In index.ToList
                Dim tmplist = item.Split(Chr(29))
                Dim n As String = tmplist(0)
                If Not indexBySupplier(supplierid).ContainsKey(n) Then indexBySupplier(supplierid).Add(n, New List(Of KeyValuePair(Of String, Integer)))
                Dim f As String = tmplist(1)
                ' An entry with nothing after char 29 still creates the key, with an empty list.
                If f <> "" Then
                    Dim freqs As String() = f.Split(Chr(30))
                    For Each freq As String In freqs.ToList
                        Dim fpair = freq.Split(Chr(31))
                        ' CInt throws if a stored count is not an integer; rows for the same
                        ' supplier id add to the same dictionary.
                        indexBySupplier(supplierid)(n).Add(New KeyValuePair(Of String, Integer)(fpair(0).ToString, CInt(fpair(1))))
                    Next
                End If
            Next
        End While
        Me.indexBySupplier = indexBySupplier
        rdr.Close()
        Finally
            c.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Writes the inverse of the layout that Load reads, one upsert per supplier, on conn2 held
    ''' open for the whole loop; tokens and keys must not contain chars 28 to 31, or the text will
    ''' not split back the same way.
    ''' </summary>
    Public Sub Save()
        conn2.Open()
        Try
        Dim supplier As String = ""
        For Each kvp As KeyValuePair(Of String, Dictionary(Of String, List(Of KeyValuePair(Of String, Integer)))) In indexBySupplier
            supplier = kvp.Key
            Dim index As New List(Of String)
            For Each kvp2 As KeyValuePair(Of String, List(Of KeyValuePair(Of String, Integer))) In kvp.Value
                Dim n As String = kvp2.Key.ToString & Chr(29)
                Dim f As New List(Of String)
                For Each kvp3 As KeyValuePair(Of String, Integer) In kvp2.Value
                    f.Add(String.Format("{0}{1}{2}", kvp3.Key.ToString, Chr(31), kvp3.Value.ToString))
                Next
                ' The pairs are written in list order, so lists sorted by CreateIndexBySupplier
                ' load back still sorted.
                n &= String.Join(Chr(30), f.ToArray)
                index.Add(n)
            Next
            Dim sindex As String = String.Join(Chr(28), index.ToArray)
            ' Updates the row when the supplier id exists and inserts it otherwise, so repeated
            ' saves keep one row per supplier.
            Dim q As String = "IF EXISTS (SELECT * FROM supplierinvoice_model WITH (NOLOCK) WHERE str_supplier_id=@supplierIdParam) UPDATE supplierinvoice_model SET str_index=@indexParam WHERE str_supplier_id=@supplierIdParam ELSE INSERT INTO supplierinvoice_model (str_supplier_id, str_index) VALUES (@supplierIdParam,@indexParam)"
            Dim command As SqlCommand = New SqlCommand(q, conn2)
            command.Parameters.AddWithValue("@supplierIdParam", supplier.ToString())
            command.Parameters.AddWithValue("@indexParam", sindex)
            command.ExecuteNonQuery()
        Next
        Finally
            conn2.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Reads the requested invoices, runs Invoice.ProcessBySupplier on each one's OCR text with the
    ''' given model, and keeps the first Invoice per id in dict.
    ''' </summary>
    Public Function TestModel(ids As Dictionary(Of Integer, String).KeyCollection, ByRef model As Model) As String
        Dim dict As New Dictionary(Of Integer, Invoice)
        If conn.State <> System.Data.ConnectionState.Open Then conn.Open()
        ' Each id is written as a quoted string literal inside the IN list.
        Dim q As String = "SELECT * FROM supplierinvoice WITH (NOLOCK) WHERE id IN ('" & String.Join("','", ids.ToArray.Select(Function(x) x.ToString).ToArray) & "')"
        Dim cmd1 As New SqlCommand(q, conn)
        Dim rdr1 As SqlDataReader = cmd1.ExecuteReader
        While rdr1.Read
            Dim ocr As String = rdr1("str_ocrdata")
            Dim inv As New Invoice(ocr, dsn, toSQLint, toSQLstr, log, logNoNewline, moneyToDecimal, numbers, validDate, luhn10, False)
            inv.ProcessBySupplier(model, rdr1("str_supplier_number"))
            Dim id As Object = rdr1("id")
            If Not dict.ContainsKey(id) Then dict.Add(id, inv)
            ' Stored column values of the row, keyed by field name, with str_supplier_number set
            ' to Nothing.
            Dim testing As New Dictionary(Of String, String)
            testing.Add("str_type_of_invoice", rdr1("str_type_of_invoice").ToString)
            testing.Add("str_supplier_name", rdr1("str_supplier_name").ToString)
            testing.Add("str_customer_number", rdr1("str_customer_number").ToString)
            testing.Add("str_invoice_number", rdr1("str_invoice_number").ToString)
            testing.Add("str_organisation_number", rdr1("str_organisation_number").ToString)
            testing.Add("str_profit_centre", rdr1("str_profit_centre").ToString)
            testing.Add("int_constructionvat", rdr1("int_constructionvat").ToString)
            testing.Add("dec_total", rdr1("dec_total").ToString)
            testing.Add("dec_vat_amount", rdr1("dec_vat_amount").ToString)
            testing.Add("str_invoice_date", rdr1("str_invoice_date").ToString)
            testing.Add("str_due_date", rdr1("str_due_date").ToString)
            testing.Add("str_supplier_number", Nothing)
            Dim recovered As Dictionary(Of String, String) = inv.RecoveredAttributes
            For Each kvp2 As KeyValuePair(Of String, String) In recovered
                Dim attr As String = kvp2.Key
            Next
        End While
        rdr1.Close()
        conn.Close()
        ' Each scored field starts with a pair of zero counters.
        Dim score As New Dictionary(Of String, Integer())
        score.Add("str_invoice_number", {0, 0})
        score.Add("str_organisation_number", {0, 0})
        score.Add("dec_total", {0, 0})
        score.Add("dec_vat_amount", {0, 0})
        score.Add("str_invoice_date", {0, 0})
        score.Add("str_due_date", {0, 0})
        Dim bysupplier As New Dictionary(Of Integer, KeyValuePair(Of String, String))
        Return String.Empty
    End Function
    ''' <summary>
    ''' Intersects the token arrays: the first trigram becomes the candidate set, and each later one
    ''' keeps only the candidates it also contains; e.g. {"Total","123","kr"} and {"123","kr","SEK"}
    ''' leave {"123","kr"}. The result is returned as a one-element list.
    ''' </summary>
    Public Function GetValueFromNGrams(field As String, ngrams As List(Of String())) As List(Of String())
        ' Throws KeyNotFoundException when field is not a header key.
        Dim regexFilter As String() = header(field)
        Dim res As String() = {}
        For Each item In ngrams
            If res.Count = 0 Then
                res = item.ToArray
            Else
                res = res.Select(Function(item2) item2).Where(Function(item3) item.Contains(item3)).ToArray
            End If
        Next
        ' The field's regex is applied only when more than one candidate remains: for dec_total
        ' the pattern ".+" keeps both, while str_invoice_date keeps only tokens shaped as four
        ' digits, dash, two digits, dash, two digits. A single survivor is returned unfiltered.
        If res.Count > 1 Then
            res = res.Select(Function(item) item).Where(Function(item) Regex.Match(item, regexFilter(1)).Success).ToArray
        End If
        Return New List(Of String()) From {res}
    End Function
    ''' <summary>
    ''' Shadows hides Object.ToString, so this version runs only through a Model-typed reference.
    ''' Output is "key= tok: counttok: count;" with no separator between pairs.
    ''' </summary>
    Public Shadows Function ToString() As String
        Dim str As String = ""
        For Each kvp As KeyValuePair(Of String, Dictionary(Of String, Integer)) In model
            Dim str2 As String = ""
            For Each kvp2 As KeyValuePair(Of String, Integer) In kvp.Value
                str2 &= String.Format("{0}: {1}", kvp2.Key, kvp2.Value)
            Next
            str &= String.Format("{0}= {1};", kvp.Key, str2)
        Next
        Return str
    End Function
    ''' <summary>
    ''' Builds a "key= token: count" string for each key of model and then of index.
    ''' </summary>
    Public Sub ToLog()
        For Each kvp As KeyValuePair(Of String, Dictionary(Of String, Integer)) In model
            Dim str2 As String = kvp.Key & "= "
            For Each kvp2 As KeyValuePair(Of String, Integer) In kvp.Value
                str2 &= String.Format("{0}: {1}", kvp2.Key, kvp2.Value)
            Next
        Next
        For Each kvp As KeyValuePair(Of String, List(Of KeyValuePair(Of String, Integer))) In index
            Dim str2 As String = kvp.Key & "= "
            For Each kvp2 As KeyValuePair(Of String, Integer) In kvp.Value
                str2 &= String.Format("{0}: {1}", kvp2.Key, kvp2.Value)
            Next
        Next
    End Sub
    ''' <summary>
    ''' An empty id selects every supplier; otherwise only the matching supplier's keys are
    ''' formatted.
    ''' </summary>
    Public Sub ToLogBySupplier(id As String)
        For Each kvp As KeyValuePair(Of String, Dictionary(Of String, List(Of KeyValuePair(Of String, Integer)))) In indexBySupplier
            Dim supplier As String = kvp.Key
            If id = "" Or id = supplier Then
                For Each kvp2 As KeyValuePair(Of String, List(Of KeyValuePair(Of String, Integer))) In kvp.Value
                    Dim str2 As String = kvp2.Key & "= "
                    For Each kvp3 As KeyValuePair(Of String, Integer) In kvp2.Value
                        str2 &= String.Format("{0}: {1}", kvp3.Key, kvp3.Value)
                    Next
                Next
            End If
        Next
    End Sub
End Class
End Namespace
