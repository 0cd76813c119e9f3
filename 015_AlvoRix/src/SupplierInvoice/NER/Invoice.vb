' Extracts invoice header fields from OCR text by scoring tokens that sit near tokens a trained
' model associates with each field. PreProcess normalizes the raw OCR: it upper-cases the text,
' rewrites day, month-name and year dates as yyyy-MM-dd, and splits amounts from SEK. It then
' tokenizes and builds the trigrams, five-token grams and token-to-gram maps that every later step
' reads, so it must run first. ProcessBySupplier gathers the grams around the supplier model's
' tokens into filteredTokens and hands them to PostProcess. PostProcess scores the candidates that
' match each field's pattern, applies per-field plausibility rules and puts one winner per field
' into RecoveredAttributes. Tokens and a debug report reach the supplierinvoice table only when
' InvoiceId is not 1 and InMemory is False.
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Data.SqlClient
Imports System.Xml.Serialization

Namespace SupplierInvoice.NER
''' <summary>
''' One instance handles one invoice. The raw OCR, every derived token list and map, the per-field
''' candidate grams and the final values all live in its fields, so a second run replaces the state
''' of the first.
''' </summary>
Public Class Invoice
    ''' <summary>
    ''' Collaborators injected by the first constructor. The other constructors leave them unset,
    ''' and PostProcess calls logNoNewline and log on every run, so ProcessBySupplier needs an
    ''' instance built with the first constructor.
    ''' </summary>
    Private log As Action(Of String)
    Private logNoNewline As Action(Of String)
    ''' <summary>
    ''' Used for the id parameter of both UPDATE statements and to read the gram size and field
    ''' number out of model keys.
    ''' </summary>
    Private toSQLint As Func(Of String, Integer)
    Private toSQLstr As Func(Of String, String)
    ''' <summary>
    ''' moneyToDecimal and numbers back the dec_total, dec_vat_amount and str_organisation_number
    ''' checks in PostProcess; validDate and luhn10 back the date and organisation-number checks.
    ''' </summary>
    Private moneyToDecimal As Func(Of String, Decimal)
    Private numbers As Func(Of String, String)
    Private validDate As Func(Of String, Boolean)
    Private luhn10 As Func(Of String, Boolean)
    ''' <summary>
    ''' Connection string for the two UPDATE statements; a connection is opened only when a write is
    ''' allowed.
    ''' </summary>
    Private dsn As String

    ''' <summary>
    ''' The value 1 doubles as the no-database marker. Tokenize and PostProcess write only when this
    ''' differs from 1, so the caller must assign the row id after construction for anything to be
    ''' stored.
    ''' </summary>
    Public InvoiceId As Integer = 1
    ''' <summary>
    ''' When True, both database writes are skipped regardless of InvoiceId.
    ''' </summary>
    Public InMemory As Boolean
    ''' <summary>
    ''' Upper-cased, date-normalized copy of ocr_data built by PreProcess; Tokenize reads it.
    ''' </summary>
    Public text As String
    Public tokens As String()
    ''' <summary>
    ''' Every run of three adjacent tokens, in order, from TriGram.
    ''' </summary>
    Public trigrams As List(Of String())
    ''' <summary>
    ''' Every run of five adjacent tokens, from NGram(5, 1); empty when there are fewer than five
    ''' tokens.
    ''' </summary>
    Public pentagrams As List(Of String())
    ''' <summary>
    ''' Raw OCR input exactly as passed in; it is also appended verbatim to debugData.
    ''' </summary>
    Public ocr_data As String
    ''' <summary>
    ''' Keyed by full model key such as dec_total-3-1. Each value lists the grams that contain one
    ''' of that key's model tokens, with repeats when several model tokens share a gram.
    ''' </summary>
    Private filteredTokens As Dictionary(Of String, List(Of String()))
    ''' <summary>
    ''' Process seeds one empty entry per header key. PostProcess replaces the whole dictionary with
    ''' its own result, which holds only the eleven fields in its keys list and so has no
    ''' str_type_of_invoice entry.
    ''' </summary>
    Public RecoveredAttributes As Dictionary(Of String, String)
    ''' <summary>
    ''' Regex chosen by DetectAttributesFormat. It stays empty unless that method finds a match, and
    ''' it is only echoed into debugData.
    ''' </summary>
    Private moneyFormat As String = ""
    ''' <summary>
    ''' Rebuilt from empty in every PostProcess run and written to str_debug_data when a write is
    ''' allowed.
    ''' </summary>
    Public debugData As String = ""

    ''' <summary>
    ''' Maps a field name to {type, pattern}. PostProcess treats element 1 as the pattern a gram
    ''' token must match to become a candidate, and every model key's prefix must be a key here.
    ''' Only the invoice number pattern is restrictive: an optional letter, digits, an optional
    ''' hyphen, then digits. It therefore needs at least two digits, e.g. A123-45 matches but 7 or
    ''' 12-34-56 do not.
    ''' </summary>
    Private ReadOnly header As New Dictionary(Of String, String()) From {
            {"str_type_of_invoice", {"string", ".+"}},
            {"str_supplier_number", {"string", ".+"}},
            {"str_supplier_name", {"string", ".+"}},
            {"str_customer_number", {"string", ".+"}},
            {"str_invoice_number", {"string", "^[a-öA-Ö]?\d+[-]?\d+$"}},
            {"str_organisation_number", {"string", ".+"}},
            {"str_profit_centre", {"string", ".+"}},
            {"int_constructionvat", {"integer", ".+"}},
            {"dec_total", {"decimal", ".+"}},
            {"dec_vat_amount", {"decimal", ".+"}},
            {"str_invoice_date", {"date", ".+"}},
            {"str_due_date", {"date", ".+"}}
        }
    ''' <summary>
    ''' Maps each distinct invoice token to every trigram (this map) or pentagram (the next) that
    ''' contains it; both are filled by CreateTokenGramMap, and a token that appears in no gram has
    ''' no key.
    ''' </summary>
    Private tokenTrigramMap As Dictionary(Of String, List(Of String()))
    Private tokenPentagramMap As Dictionary(Of String, List(Of String()))

    ''' <summary>
    ''' Only stores the collaborators and the OCR text; nothing is parsed until PreProcess runs.
    ''' InvoiceId is forced back to 1, so database writes stay off until the caller sets it.
    ''' </summary>
    Public Sub New(ocr As String, dsnArg As String,
        ByRef toSQLintArg As Func(Of String, Integer),
        ByRef toSQLstrArg As Func(Of String, String),
        ByRef logArg As Action(Of String),
        ByRef logNoNewLineArg As Action(Of String),
        ByRef moneyToDecimalArg As Func(Of String, Decimal),
        ByRef numbersArg As Func(Of String, String),
        ByRef validDateArg As Func(Of String, Boolean),
        ByRef luhn10Arg As Func(Of String, Boolean),
      Optional inMemoryArg As Boolean = False)
        toSQLint = toSQLintArg
        toSQLstr = toSQLstrArg
        moneyToDecimal = moneyToDecimalArg
        numbers = numbersArg
        validDate = validDateArg
        luhn10 = luhn10Arg
        log = logArg
        logNoNewline = logNoNewLineArg
        dsn = dsnArg
        ocr_data = ocr
        InvoiceId = 1
        InMemory = inMemoryArg
    End Sub

    Public Sub New(targets As Dictionary(Of String, String))
        InvoiceId = 1
    End Sub

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Slides a window of three over tokens, so N tokens give N-2 trigrams, e.g. A B C D gives
    ''' (A,B,C) and (B,C,D). Fewer than three tokens give an empty list because the loop bound is
    ''' negative. tokens must already be set by Tokenize.
    ''' </summary>
    Public Function TriGram(Optional save As Boolean = False) As List(Of String())
        Try
            Dim tris As New List(Of String())
            For i = 0 To tokens.Count() - 3
                tris.Add(New String() {tokens(i), tokens(i + 1), tokens(i + 2)})
            Next
            TriGram = tris
        Catch ex As Exception
            Dim msg = "Error in TriGram"
            log(msg)
            Throw New Exception(msg, ex)
        End Try
    End Function

    ''' <summary>
    ''' Builds grams of n tokens taken s positions apart, starting at each index where the whole
    ''' gram still fits. A gram spans n + (n-1)(s-1) positions, so the loop ends at tokens.Length
    ''' minus that span. E.g. n = 5, s = 1 over 7 tokens gives starts 0 to 2 and three grams, while
    ''' n = 3, s = 2 takes tokens i, i+2 and i+4.
    ''' </summary>
    Public Function NGram(n As Integer, s As Integer) As List(Of String())
        Try
            Dim nGrams As New List(Of String())

            For i = 0 To tokens.GetUpperBound(0) - (n + (n - 1) * (s - 1)) + 1
                Dim gram As New List(Of String)
                For j = 0 To n - 1
                    gram.Add(tokens(i + j * s))
                Next
                nGrams.Add(gram.ToArray())
            Next

            NGram = nGrams
        Catch ex As Exception
            Dim msg = "Error in NGram"
            log(msg)
            Throw New Exception(msg, ex)
        End Try
    End Function

    ''' <summary>
    ''' Splits text into the tokens that TriGram, NGram and CreateTokenGramMap all read, and stores
    ''' the token list in the invoice row when a write is allowed.
    ''' </summary>
    Public Sub Tokenize()
        Try
            tokens = Data.Tokenize(text).ToArray
            If InvoiceId <> 1 And (Not InMemory) Then
                Using sqlCon As New SqlConnection(dsn)
                sqlCon.Open()
                ' The token list is stored as XmlSerializer output for a List(Of String), so the
                ' same serializer type can read it back.
                Dim stringwriter As New StringWriter()
                Dim reader As New XmlSerializer(GetType(List(Of String)))
                reader.Serialize(stringwriter, tokens.ToList)
                Dim xmlResult = stringwriter.ToString
                Dim resCmd = "UPDATE supplierinvoice SET str_tokens = @tokens WHERE id = @id"
                Dim sqlCmd = New SqlCommand(resCmd, sqlCon)
                sqlCmd.Parameters.AddWithValue("@tokens", xmlResult)
                sqlCmd.Parameters.AddWithValue("@id", toSQLint(CStr(InvoiceId)))
                sqlCmd.ExecuteNonQuery()
                End Using
            End If
        Catch ex As Exception
            Dim msg = "Error in Tokenize"
            log(msg)
            Throw New Exception(msg, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Builds tokenTrigramMap and tokenPentagramMap by testing every distinct token against every
    ''' gram, so the cost grows with distinct tokens times grams. It requires tokens, trigrams and
    ''' pentagrams from PreProcess. A gram is listed under each of its distinct tokens.
    ''' </summary>
    Private Sub CreateTokenGramMap()
        Try
            tokenTrigramMap = New Dictionary(Of String, List(Of String()))()

            ' Iterate through each token
            For Each token As String In tokens.Distinct()
                ' Iterate through each trigram
                For Each trigram As String() In trigrams
                    ' Contains compares whole tokens. Each distinct token is visited once, so
                    ' each of its grams appears once in its list.
                    If trigram.Contains(token) Then
                        ' If token is not already a key in the dictionary, add it with an empty list
                        If (Not tokenTrigramMap.ContainsKey(token)) Then
                            tokenTrigramMap.Add(token, New List(Of String())())
                        End If

                        ' Add the current trigram to the list associated with the token
                        tokenTrigramMap(token).Add(trigram)
                    End If
                Next
            Next

            '' Iterate through each token
            tokenPentagramMap = New Dictionary(Of String, List(Of String()))()
            ' Same scan for pentagrams. With fewer than five tokens the gram list is empty, this
            ' map stays empty, and the pentagram lookups in ProcessBySupplier find nothing.
            For Each token In tokens.Distinct()
                ' Iterate through each pentagram
                For Each pentagram As String() In pentagrams
                    If pentagram.Contains(token) Then
                        ' If token is not already a key in the dictionary, add it with an empty list
                        If (Not tokenPentagramMap.ContainsKey(token)) Then
                            tokenPentagramMap.Add(token, New List(Of String())())
                        End If

                        ' Add the current pentagram to the list associated with the token
                        tokenPentagramMap(token).Add(pentagram)
                    End If
                Next
            Next
        Catch ex As Exception
            Dim msg = "Error in CreateTokenGramMap"
            log(msg)
            Throw New Exception(msg, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Normalizes ocr_data into text, then runs tokenizing, gram building and mapping in the only
    ''' order that works: the grams need tokens, and the maps need both gram lists.
    ''' </summary>
    Public Sub PreProcess()
        Try
            ' The pattern \\n matches a literal backslash followed by n, i.e. an escaped newline
            ' left in the OCR string, not a real line break. It is removed without a space, so the
            ' words on either side join.
            text = Regex.Replace(ocr_data, "\\n", "").ToUpper

            ' Lower-case Swedish month names and abbreviations mapped to month numbers; the keys
            ' must match the lower-cased regex groups below.
            Dim monthsDict As New Dictionary(Of String, Integer) From {
                {"jan", 1},
                {"feb", 2},
                {"mar", 3},
                {"apr", 4},
                {"maj", 5},
                {"jun", 6},
                {"jul", 7},
                {"aug", 8},
                {"sep", 9},
                {"okt", 10},
                {"nov", 11},
                {"dec", 12},
                {"januari", 1},
                {"februari", 2},
                {"mars", 3},
                {"april", 4},
                {"juni", 6},
                {"juli", 7},
                {"augusti", 8},
                {"september", 9},
                {"oktober", 10},
                {"november", 11},
                {"december", 12}}

            'convert dates
            Dim dateMatchList = Regex.Matches(text.ToLower, "(\d{1,2})\s(jan|feb|mar|apr|maj|jun|jul|aug|sep|okt|nov|dec|januari|februari|mars|april|maj|juni|juli|augusti|september|oktober|november|december)\s((\d{4})|(\d{2}))")
            ' Matches come from a lower-cased snapshot of text taken before the loop, so later
            ' replacements do not shift them. Full names such as mars still match although mar
            ' comes first in the alternation: mar fails at the following whitespace, and the
            ' engine backtracks to the longer name.
            For Each status As Match In dateMatchList
                Dim s = status.Groups()
                Dim d = Integer.Parse(s(1).Value)
                Dim m = Integer.Parse(CStr(monthsDict(s(2).Value)))
                ' A two-digit year is expanded to four digits: "5 okt 23" becomes "2023-10-05".
                Dim y = System.Globalization.CultureInfo.InvariantCulture.Calendar.ToFourDigitYear(Integer.Parse(s(3).Value))
                ' The zero-padding below yields yyyy-MM-dd, e.g. day 5, month 3, year 2024 gives
                ' 2024-03-05, a form that string-sorts in date order.
                Dim convertedDate As String = CStr(y)
                If m < 10 Then
                    convertedDate &= "-0" & m
                Else
                    convertedDate &= "-" & m
                End If
                If d < 10 Then
                    convertedDate &= "-0" & d
                Else
                    convertedDate &= "-" & d
                End If

                ' The upper-cased match is itself used as the pattern. It holds only digits,
                ' letters and whitespace, so it matches literally and replaces every occurrence of
                ' the same date text at once. A later identical match then finds nothing left to
                ' replace.
                text = Regex.Replace(text, s(0).Value.ToUpper, convertedDate).ToUpper
            Next

            'Insert space btw money and SEK
            text = Regex.Replace(text, "(-?\d+[\,\.]?\d*)(sek|SEK)", Function(match As Match) $"{match.Groups(1).Value} {match.Groups(2).Value}")

            ' Tokenize must see the final text, after the dates are rewritten and amounts glued to
            ' SEK are split off (1250,50SEK becomes 1250,50 SEK).
            Tokenize()
            trigrams = TriGram()
            pentagrams = NGram(5, 1)
            CreateTokenGramMap()

        Catch ex As Exception
            Dim msg = "Error in PreProcess"
            log(msg)
            Throw New Exception(msg, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Checks the raw OCR for a whitespace-bounded amount in 1,234.56 style or in 1.234,56 style.
    ''' The first style is tested first, so it wins when both occur. The matching pattern is stored
    ''' in moneyFormat without the whitespace; if neither style occurs, moneyFormat keeps its
    ''' previous value.
    ''' </summary>
    Private Sub DetectAttributesFormat()
        Try
            Dim tmp = ocr_data
            Dim withDecimal = "\s\d{1,3}(,\d{3})*\.\d{2}\s"
            Dim withComma = "\s\d{1,3}(\.\d{3})*,\d{2}\s"

            If Regex.IsMatch(tmp, withDecimal) Then
                moneyFormat = "\d{1,3}(,\d{3})*\.\d{2}"
            ElseIf Regex.IsMatch(tmp, withComma) Then
                moneyFormat = "\d{1,3}(\.\d{3})*,\d{2}"
            End If
        Catch ex As Exception
            Dim msg = "Error in DetectAttributesFormat"
            log(msg)
            Throw New Exception(msg, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Runs PreProcess, seeds RecoveredAttributes with an empty value for every header key, and
    ''' collects into filteredTokens the trigrams around each token of model.index. It does not call
    ''' PostProcess, so no attribute values are chosen here.
    ''' </summary>
    Public Sub Process(ByRef model As Model)
        Try
            PreProcess()

            RecoveredAttributes = New Dictionary(Of String, String)
            For Each keyValuePair As KeyValuePair(Of String, String()) In header
                ' Add the key to RecoveredAttributes if it doesn't exist
                If Not RecoveredAttributes.ContainsKey(keyValuePair.Key) Then
                    RecoveredAttributes.Add(keyValuePair.Key, "")
                End If
            Next

            filteredTokens = New Dictionary(Of String, List(Of String()))
            For Each item In model.index
                ' Entries with no tokens get no filteredTokens key at all.
                If item.Value.Count <> 0 Then
                    'add token field to filteredtokens
                    Dim firstFreq = item.Value(0)
                    Dim maxVal = firstFreq.Value
                    Dim threashold As Decimal = maxVal * 0.7

                    ' Add the key to filteredTokens if it doesn't exist
                    If Not filteredTokens.ContainsKey(item.Key) Then
                        filteredTokens.Add(item.Key, New List(Of String()))
                    End If

                    'go through trigrams for this token.item
                    For Each keyValuePair As KeyValuePair(Of String, Integer) In item.Value
                        ' Model tokens are upper-cased to match the upper-cased invoice tokens in
                        ' tokenTrigramMap.
                        Dim token = keyValuePair.Key.ToUpper()
                        Dim val = keyValuePair.Value
                        ' If tokenTrigramMap contains the key 'token'
                        If tokenTrigramMap.ContainsKey(token) Then
                            ' A trigram that contains several model tokens is added once per
                            ' token, so the list can hold repeats.
                            filteredTokens(item.Key).AddRange(tokenTrigramMap(token))
                        End If
                    Next
                End If
            Next
        Catch ex As Exception
            Dim msg = "Error in Process"
            log(msg)
            Throw New Exception(msg, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Supplier-specific pipeline: PreProcess, collect grams per model key, then PostProcess to
    ''' score them and fill RecoveredAttributes. Model keys are split as field-gram-fieldnumber,
    ''' e.g. dec_total-3-1. A key with fewer than three hyphen-separated parts makes the Split
    ''' indexing throw, and that exception is wrapped and rethrown.
    ''' </summary>
    Public Sub ProcessBySupplier(ByRef model As Model, supplierId As String)
        Try
            PreProcess()

            filteredTokens = New Dictionary(Of String, List(Of String()))
            Dim suppIndex As New List(Of String)
            For Each item In model.indexBySupplier(supplierId)
                suppIndex.Add("(" & item.Key & ", " & item.Value.Count & ")")
                'add token field to filteredtokens
                Dim splitted = Split(item.Key, "-")
                ' For dec_total-3-1, splitted(1) gives gram 3 and splitted(2) gives field 1.
                Dim gram = toSQLint(splitted(1))
                Dim field = toSQLint(splitted(2))
                suppIndex.Add(gram & " : " & field)

                ' Add the key to filteredTokens if it doesn't exist
                If Not filteredTokens.ContainsKey(item.Key) Then
                    ' Every model key gets a list even when it has no tokens, so PostProcess
                    ' visits it. Such a list stays empty and is skipped there.
                    filteredTokens.Add(item.Key, New List(Of String()))
                End If

                If item.Value.Count <> 0 Then
                    ' Add the key to filteredTokens if it doesn't exist
                    If Not filteredTokens.ContainsKey(item.Key) Then
                        filteredTokens.Add(item.Key, New List(Of String()))
                    End If

                    'go through trigrams for this token.item
                    For Each keyValuePair As KeyValuePair(Of String, Integer) In item.Value
                        Dim token = keyValuePair.Key.ToUpper()
                        Dim val = keyValuePair.Value
                        ' If tokenTrigramMap contains the key 'token'
                        If gram = 3 And field = 1 And tokenTrigramMap.ContainsKey(token) Then 'add trigrams if dec_total
                            filteredTokens(item.Key).AddRange(tokenTrigramMap(token))
                        End If

                        If gram = 5 And field = 2 And tokenPentagramMap.ContainsKey(token) Then 'add pentagrams if dec_vat_amount
                            filteredTokens(item.Key).AddRange(tokenPentagramMap(token))
                        End If
                    Next
                End If
            Next
            ' PostProcess reads filteredTokens together with the same supplier model, and it is
            ' the step that sets RecoveredAttributes.
            PostProcess(model, supplierId)

        Catch ex As Exception
            Dim msg = "Error in ProcessBySupplier"
            log(msg)
            Throw New Exception(msg, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Formats each gram as (a,b,c) and returns the strings as an array.
    ''' </summary>
    Private Function CompileTrigramsToLog(gramList As List(Of String())) As Array
        Try
            Dim grams As New List(Of String)
            For Each gram In gramList
                grams.Add("(" + String.Join(",", gram) + ")")
            Next
            Return grams.ToArray
        Catch ex As Exception
            Dim msg = "Error in CompileTrigramsToLog"
            log(msg)
            Throw New Exception(msg, ex)
        End Try
    End Function

    ''' <summary>
    ''' Renders the scoring index as one block per field, with candidates sorted by descending
    ''' points, as [:FIELD: (token, points),...]; blank lines separate the blocks. The \n in the
    ''' interpolated string is not an escape in Visual Basic, so it appears as the two characters
    ''' backslash and n.
    ''' </summary>
    Private Function CompileIndexToLog(index As Dictionary(Of String, Dictionary(Of String, Long))) As String
        Try
            Dim result As String = ""
            result += "=========== INDEX: LIST OF TOKENS AND THE POINTS GIVEN TO THE TOKENS BY THE MODEL AND ON MODELED INVOICE TRIGRAMS ===========" + vbCrLf
            Dim compiledList = New List(Of String)

            'sort dict
            For Each item In index
                Dim innerdict = item.Value
                ' Sort the model based on value

                Dim modelSorted = innerdict.OrderByDescending(Function(entry) entry.Value).ToDictionary(Function(pair) pair.Key, Function(pair) pair.Value)

                Dim arr As New List(Of String)
                For Each modelEntry In modelSorted
                    arr.Add($"({modelEntry.Key}, {modelEntry.Value})")
                Next

                compiledList.Add($"[:{item.Key.ToUpper}: {String.Join(",", arr.ToArray)}]\n")
            Next

            For Each entry In compiledList
                result = result + entry + vbCrLf + vbCrLf
            Next

            Return result
        Catch ex As Exception
            Dim msg = "Error in CompileIndexToLog"
            log(msg)
            Throw New Exception(msg, ex)
        End Try
    End Function

    ''' <summary>
    ''' Renders the chosen value per field, ordered by the value strings in descending order rather
    ''' than by field name.
    ''' </summary>
    Private Function CompileResToLog(res As Dictionary(Of String, String)) As String
        Try
            Dim result As String = ""
            result += "=========== RESULT: LIST OF THE WINNING DATAPOINT IN EACH INVOICE ATTRIBUTE ===========" + vbCrLf
            Dim compiledList = New List(Of String)

            'sort dict
            Dim sortmodel = res
            Dim modelSorted = sortmodel.OrderByDescending(Function(entry) entry.Value).ToDictionary(Function(pair) pair.Key, Function(pair) pair.Value)

            For Each modelEntry In modelSorted
                compiledList.Add($"({modelEntry.Key}, {modelEntry.Value})")
            Next

            For Each entry In compiledList
                result = result + entry + vbCrLf + vbCrLf
            Next

            Return result
        Catch ex As Exception
            Dim msg = "Error in CompileResToLog"
            log(msg)
            Throw New Exception(msg, ex)
        End Try
    End Function

    ''' <summary>
    ''' Joins grams as (a,b,c),(d,e,f); an empty list gives an empty string.
    ''' </summary>
    Private Function compileNGramToLog(ngrams As List(Of String())) As String
        Dim columnStrings As List(Of String) = ngrams.Select(Function(ngram) $"({String.Join(",", ngram)})").ToList()
        Return String.Join(",", columnStrings)
    End Function

    ''' <summary>
    ''' Lists the supplier's model entries as :KEY: token: weight, ... in the model's own
    ''' enumeration order; no sorting is applied.
    ''' </summary>
    Private Function CompileModelToLog(ByRef model As Model, supplierId As String) As String
        Try
            Dim result As String = ""
            result += "=========== MODEL: LIST OF TOKENS FOR GIVING OUT POINTS WHEN PROCESSING A NEW INVOICE ===========" + vbCrLf

            Dim compiledList = New List(Of String)

            Dim sorted = model.indexBySupplier(supplierId)

            For Each entry In sorted
                Dim item = entry.Key
                Dim options = entry.Value

                Dim arr As New List(Of String)
                For Each modelEntry In options
                    arr.Add($"{modelEntry.Key}: {modelEntry.Value}")
                Next

                compiledList.Add(":" & item.ToUpper & ": " & String.Join(", ", arr.ToArray))
            Next

            For Each entry In compiledList
                result = result + entry + vbCrLf + vbCrLf
            Next

            Return result
        Catch ex As Exception
            Dim msg = "Error in CompileModelToLog"
            log(msg)
            Throw New Exception(msg, ex)
        End Try
    End Function

    ''' <summary>
    ''' Debug view of which invoice grams contain each model token. The key's gram size and field
    ''' number are concatenated, so dec_total-3-1 gives 31 and goes to the trigram section, while
    ''' any other pair, such as 52, is looked up among pentagrams. Model tokens are compared as
    ''' stored, without the upper-casing that ProcessBySupplier applies.
    ''' </summary>
    Private Function MapModelTokensWithNGramsToLog(ByRef model As Model, supplierId As String) As String
        Try
            Dim mappingString = "NGRAMS PER TOKEN IN MODEL" & vbCrLf
            Dim trigramString As String = ""
            Dim pentagramString As String = ""
            Dim trigramGrams As New List(Of String())
            Dim pentagramGrams As New List(Of String())

            For Each itemDict In model.indexBySupplier(supplierId) 'get model for supplier
                Dim field = Split(itemDict.Key, "-")(0)
                Dim gramnField = Split(itemDict.Key, "-")(1) & Split(itemDict.Key, "-")(2)

                If gramnField = "31" Then
                    trigramString += itemDict.Key & vbCrLf
                    For Each item In itemDict.Value 'get model for supplier & gramfield
                        Dim smallitem = item.Key
                        Dim possibleGrams = ngramsWithToken(smallitem, gramnField)
                        trigramString += item.Key & "(" & item.Value & "): " & compileNGramToLog(possibleGrams) & vbCrLf
                        trigramGrams.AddRange(possibleGrams)
                    Next
                Else
                    pentagramString += itemDict.Key & vbCrLf
                    For Each item In itemDict.Value 'get model for supplier & gramfield
                        Dim smallitem = item.Key
                        Dim possibleGrams = ngramsWithToken(smallitem, gramnField)
                        pentagramString += item.Key & "(" & item.Value & "): " & compileNGramToLog(possibleGrams) & vbCrLf
                        pentagramGrams.AddRange(possibleGrams)
                    Next
                End If
            Next

            mappingString += trigramString & vbCrLf
            mappingString += pentagramString & vbCrLf

            Return mappingString
        Catch ex As Exception
            Dim msg = "Error in MapModelTokensWithNGramsToLog"
            log(msg)
            Throw New Exception(msg, ex)
        End Try
    End Function

    ''' <summary>
    ''' Returns the grams that contain an element exactly equal to token: trigrams for gram type 31,
    ''' pentagrams for any other type.
    ''' </summary>
    Private Function ngramsWithToken(ByRef token As String, gramType As String) As List(Of String())
        Try 'trigrams/pentargams that conatain token
            Dim possibleGrams As New List(Of String())
            Dim grams As List(Of String())
            If gramType = "31" Then
                grams = trigrams
            Else
                grams = pentagrams
            End If
            For Each gram In grams
                If gram.Contains(token) Then
                    possibleGrams.Add(gram)
                End If
            Next
            Return possibleGrams
        Catch ex As Exception
            Dim msg = "Error in ngramsWithToken"
            log(msg)
            Throw New Exception(msg, ex)
        End Try
    End Function

    ''' <summary>
    ''' Turns filteredTokens into one value per field in two stages. First it builds index, which
    ''' maps each field to candidate tokens and their summed points, from grams containing a token
    ''' that matches the field's header pattern. Then it works through the fields in a fixed order,
    ''' dropping implausible candidates and picking the highest score. It then swaps the dates if
    ''' needed and builds debugData, stores debugData when allowed, and publishes result as
    ''' RecoveredAttributes.
    ''' </summary>
    Private Sub PostProcess(ByRef model As Model, supplierId As String)
        logNoNewline("PostProcess")

        logNoNewline("Filter tokens")
        ''Dictionary(Of field token, Dict(value, totalpoints)))
        Dim index As New Dictionary(Of String, Dictionary(Of String, Long))
        Dim ngramFiltered As List(Of String())

        Try
            For Each filtered In filteredTokens

                'filtered:{"dec_total-3-1", List...}
                Dim item As String()
                ' The field name is the key prefix, e.g. dec_total from dec_total-3-1. A prefix
                ' missing from header throws KeyNotFoundException, which ends index building at
                ' the catch below while keeping what was already collected.
                Dim key = Split(filtered.Key, "-")(0)
                Dim ngrams = filtered.Value

                Dim field = header(key)

                If Not index.ContainsKey(key) Then
                    index.Add(key, New Dictionary(Of String, Long))
                End If

                ' Lists with zero or one gram are skipped, so a field needs at least two grams to
                ' get candidates.
                If ngrams.Count > 1 Then
                    'keep the ngrams that contain a token matching the field
                    ngramFiltered = ngrams.Select(Function(item2) item2) _
                        .Where(Function(item2) item2.Select(Function(item3) item3).Where(Function(item3) Regex.IsMatch(item3, field(1))).Count > 0) _
                        .ToList

                    'loop through ngrams for a field
                    For Each item In ngramFiltered
                        ' Points for every token of this gram, from the supplier model's weights
                        ' for this key; see CalculateNgramPoints.
                        Dim values = CalculateNgramPoints(item, model.indexBySupplier(supplierId).Item(filtered.Key)) ' slice of model for supplier and token field

                        ' Only tokens matching the field pattern are credited. A token found in
                        ' several grams collects points from each, and a matching token that is
                        ' itself a model token gets -1 from CalculateNgramPoints.
                        For Each token In item
                            If Regex.IsMatch(token, field(1)) Then
                                If Not index(key).ContainsKey(token) Then
                                    index(key).Add(token, 0)
                                End If
                                index(key)(token) += values(token)
                            End If
                        Next
                    Next
                End If
            Next
        Catch ex As Exception
            ' A failure above stops further index building but not the selection below, which uses
            ' whatever index holds.
            log("Supplier invoice(invoice id = " & InvoiceId & "), Try to add copy")
        End Try

        ' Order matters: dec_total is chosen before dec_vat_amount, which reads it, and both dates
        ' before str_invoice_number, which compares against them. str_type_of_invoice is absent,
        ' so result never contains it.
        Dim keys = New List(Of String) From {"dec_total", "dec_vat_amount", "str_invoice_date", "str_due_date", "str_invoice_number",
                                             "str_organisation_number", "int_constructionvat", "str_customer_number",
                                             "str_profit_centre", "str_supplier_name", "str_supplier_number"}

        logNoNewline("Get the token with highest count")
        Dim result = New Dictionary(Of String, String)
        debugData = ""

        Try
            '' Post process checks of the top scoring result
            For Each field In keys
                Dim winner = New List(Of String) From {}
                ' highScore starts at 0, so negative totals never win; when no candidate is
                ' positive, candidates scoring exactly 0 tie for the win.
                Dim highScore = 0
                Dim res = New Dictionary(Of String, Integer)
                ' A field that no model key produced has no candidates and ends up "".
                For Each item In If(index.ContainsKey(field), index(field), New Dictionary(Of String, Long))
                    Try
                        Dim itemKey As String = item.Key
                        Dim itemValue As Long = item.Value
                        Dim add As Boolean = True

                        Select Case field
                            Case "str_invoice_number"
                                Try
                                    'many elements contain invoice number if there is no other data in ocr matched with ner
                                    'if itemkey consists of zeros only OR has the same value as str_invoice_date/str_due_date set add = false
                                    If Regex.IsMatch(itemKey, "^0+$") Or result("str_invoice_date") = itemKey Or result("str_due_date") = itemKey Then
                                        add = False
                                    End If
                                Catch ex As Exception
                                    Throw New Exception("case str_invoice_number", ex)
                                End Try

                            Case "dec_vat_amount"
                                Try
                                    ' Compares against the chosen total as converted by
                                    ' moneyToDecimal. Both branches reject candidates shaped like
                                    ' three digits, a space and two non-zero digits, as well as
                                    ' zero and values from 0 to 1 inclusive. The upper cap is 1
                                    ' 000 000 000 when the total is exactly 1, and 30% of the
                                    ' total otherwise; e.g. a total of 1000 accepts 250 and
                                    ' rejects 350.
                                    Dim topTotal = moneyToDecimal(result("dec_total")) 'only compair itemkey to dec_total
                                    Dim convertedKey = moneyToDecimal(itemKey)
                                    'vat can not be 0
                                    'vat can not be between 0 and 1

                                    If topTotal = 1 Then
                                        'vat can not be > 1 000 000 000
                                        If Regex.IsMatch(itemKey, "\d{3} [1-9]{2}") Or convertedKey = 0 Or convertedKey > 1000000000 Or (convertedKey > 0 And convertedKey <= 1) Then
                                            add = False 'skip this vat and use next
                                        End If
                                    Else
                                        'vat can not be more than 30% of the total
                                        If (Regex.IsMatch(itemKey, "\d{3} [1-9]{2}") Or convertedKey = 0 OrElse convertedKey > 0.3 * topTotal) _
                Or convertedKey > 0 And convertedKey <= 1 Then
                                            ' And binds tighter than Or, so the last test reads
                                            ' (convertedKey > 0 And convertedKey <= 1), as in the
                                            ' first branch.
                                            add = False
                                        End If
                                    End If
                                Catch ex As Exception
                                    Throw New Exception("case dec_vat_amount", ex)
                                End Try

                            Case "dec_total"
                                Try
                                    ' Undoes common OCR letter-for-digit swaps before the checks:
                                    ' I, l and | become 1, S becomes 5, and o and O become 0. The
                                    ' | inside the brackets is a literal character. E.g. 1O0,SO
                                    ' becomes 100,50. The rewritten text is what gets scored, so
                                    ' variants that normalize to the same text add together in
                                    ' res.
                                    itemKey = Regex.Replace(Regex.Replace(Regex.Replace(itemKey, "[I|l]", "1"), "S", "5"), "[o|O]", "0")

                                    'dec_total can not be "blank space number: number 1-3" or any letters or -
                                    'dec_total can not be 0 / value can not be 0
                                    'dec_total can not be larger than 1 000 000 000
                                    'dec_total can not be <= 1
                                    Dim convertedKey = moneyToDecimal(itemKey)
                                    ' Rejects any of these: a value exactly like 123 45 whose last
                                    ' digit is non-zero; any letter, hyphen or colon; a leading 0
                                    ' after an optional space or asterisk; zero; more than 1 000
                                    ' 000 000; or 1 or less.
                                    If Regex.IsMatch(itemKey, "^\d{3} [0-9][1-9]$") Or Regex.IsMatch(itemKey, "[a-öA-Ö\-\:]") Or Regex.IsMatch(itemKey, "^[\s*]?0") Or moneyToDecimal(itemKey) = 0 Or convertedKey > 1000000000 Or convertedKey <= 1 Then
                                        add = False
                                    End If
                                Catch ex As Exception
                                    Throw New Exception("case dec_total", ex)
                                End Try

                            Case "str_organisation_number"
                                Try
                                    Dim digits = numbers(itemKey)
                                    ' Accepts only pure digit strings of 6 to 25 characters, so a
                                    ' hyphenated form such as 123456-7890 is rejected.
                                    If Regex.IsMatch(itemKey, "[^\d]") Or digits = "" Or itemKey.Length > 25 Or itemKey.Length < 6 Then 'str_organisation_number can only contain numbers
                                        add = False
                                    End If
                                    'organisastion number contains max 25 numbers
                                Catch ex As Exception
                                    Throw New Exception("case str_organisation_number", ex)
                                End Try

                            Case "str_invoice_date"
                                Try
                                    ' Acceptance is left entirely to the injected validDate.
                                    If Not validDate(itemKey) Then
                                        add = False
                                    End If
                                    'must be a valid date
                                Catch ex As Exception
                                    Throw New Exception("case str_invoice_date", ex)
                                End Try

                            Case "str_due_date"
                                Try
                                    If Not validDate(itemKey) Then
                                        add = False
                                    End If
                                    'must be a valid date
                                Catch ex As Exception
                                    Throw New Exception("case str_due_date", ex)
                                End Try
                        End Select

                        If add Then
                            Try
                                ' Index keys are unique per field, so a repeat here happens only
                                ' when the dec_total rewrite maps two OCR variants to the same
                                ' text; their points are then summed. CInt throws on a score
                                ' beyond Integer range, which is logged, and the candidate is
                                ' skipped.
                                If Not res.ContainsKey(itemKey) Then 'if token not added, add. if added, add value to total value
                                    res.Add(itemKey, CInt(itemValue))
                                Else
                                    res(itemKey) += itemValue
                                End If
                            Catch ex As Exception
                                log("Supplier invoice(invoice id = " & InvoiceId & "), Try to add copy")
                            End Try
                        End If

                    Catch ex As Exception
                        ' Rethrowing here ends the whole field loop. The outer catch logs it, the
                        ' remaining fields, sanity checks and debug text are skipped, and result,
                        ' missing those fields, still becomes RecoveredAttributes.
                        Throw New Exception("For Each keyValuePair As KeyValuePair(Of String, Long) In index.Item(field) 'item.Value", ex)
                    End Try
                Next

                'Get one organisation number with luhn check
                If field = "str_organisation_number" Then
                    'get organisation number that follow the luhn alg
                    Try
                        ' If any candidate passes luhn10, only those candidates remain in res; if
                        ' none passes, all stay.
                        Dim luhnNumberDict As New Dictionary(Of String, Integer)
                        For Each keyValuePair As KeyValuePair(Of String, Integer) In res
                            If luhn10(keyValuePair.Key) Then
                                luhnNumberDict.Add(keyValuePair.Key, keyValuePair.Value)
                            End If
                        Next

                        'get vote for luhn nums
                        Dim highestVote = 0
                        For Each item2 In res
                            If item2.Value > highestVote Then
                                highestVote = item2.Value
                            End If
                        Next

                        'change list to luhn numbers
                        If luhnNumberDict.Count > 0 Then
                            res.Clear()
                            For Each keyValuePair As KeyValuePair(Of String, Integer) In luhnNumberDict
                                res.Add(keyValuePair.Key, keyValuePair.Value)
                            Next
                        End If
                    Catch ex As Exception
                        Throw New Exception("if field = str_organisation_number", ex)
                    End Try
                End If

                'add highest val to winner
                Try
                    ' Highest total among the remaining candidates.
                    For Each item2 In res
                        If item2.Value > highScore Then
                            highScore = item2.Value
                        End If
                    Next
                Catch ex As Exception
                    Throw New Exception("for each item2 in res", ex)
                End Try

                'add winner token
                Try
                    ' Every candidate that shares the top score is collected, and the first one
                    ' enumerated is taken.
                    For Each keyValuePair As KeyValuePair(Of String, Integer) In res
                        If keyValuePair.Value = highScore Then
                            winner.Add(keyValuePair.Key)
                        End If
                    Next
                Catch ex As Exception
                    Throw New Exception("For Each keyValuePair As KeyValuePair(Of String, Integer) In res ", ex)
                End Try

                'Add winner token to result
                Try
                    ' A field with no surviving candidate is stored as an empty string, so each
                    ' field in keys has an entry.
                    If winner.Count = 0 Then
                        result.Add(field, "")
                    Else
                        result.Add(field, winner(0).ToString)
                    End If
                Catch ex As Exception
                    Throw New Exception("If winner.Count = 0 Then", ex)
                End Try
            Next

            Try
                ' Passes only positive-scored total and VAT candidates, best first. If index lacks
                ' dec_total or dec_vat_amount, the lookup throws; that is caught and only logged.
                ' The call receives the index, not result, so it leaves the chosen values as they
                ' are.
                SanityCheckTotalsAndVats(
                    index("dec_total").Where(Function(pair) pair.Value > 0).OrderByDescending(Function(pair) pair.Value),
                    index("dec_vat_amount").Where(Function(pair) pair.Value > 0).OrderByDescending(Function(pair) pair.Value)
                )
            Catch ex As Exception
                log($"Error in sanity check")
            End Try
            'sanity check invoice dates
            Try
                ' Swaps the two dates in result in place when the invoice date is later than the
                ' due date.
                SanityCheckInvoiceDates(result)
            Catch ex As Exception
                log($"Error sanity checking invoice dates {ex.Message} {ex.InnerException?.Message} {ex.StackTrace}")
            End Try

            Try
                ' Report order: money format, scored index, model, result, raw OCR,
                ' model-token-to-gram mapping, then all trigrams and all pentagrams.
                debugData += "Precumed money format: " + moneyFormat + vbCrLf + vbCrLf
                debugData += CompileIndexToLog(index)
                debugData += vbCrLf
                debugData += vbCrLf
                debugData += CompileModelToLog(model, supplierId)
                debugData += vbCrLf
                debugData += vbCrLf
                debugData += CompileResToLog(result)
                debugData += vbCrLf
                debugData += vbCrLf
                debugData += "================================= OCR ================================="
                debugData += ocr_data
                debugData += vbCrLf
                debugData += vbCrLf
                debugData += MapModelTokensWithNGramsToLog(model, supplierId)
                debugData += vbCrLf
                debugData += vbCrLf
                debugData += compileNGramToLog(trigrams)
                debugData += vbCrLf
                debugData += vbCrLf
                debugData += compileNGramToLog(pentagrams)
            Catch ex As Exception
                log("Supplier invoice(invoice id = " & InvoiceId & "), Post process debugdata assignment: " & ex.ToString())
            End Try

            ' A report shorter than 150 characters is treated as missing and logged.
            If debugData.Length < 150 Then
                log("No debug data(invoice id = " & InvoiceId & ")")
            End If
        Catch ex As Exception
            log("Supplier invoice(invoice id = " & InvoiceId & "), Post process: " & ex.ToString())
        End Try

        'set debug data
        Try
            ' Like the token write in Tokenize, this write is gated on InMemory and
            ' InvoiceId. A failure here is only logged.
            If InvoiceId <> 1 And (Not InMemory) Then
                ' The report is stored even when earlier steps failed; with InvoiceId 1 or
                ' InMemory set, nothing is written.
                Using sqlCon As New SqlConnection(dsn)
                    sqlCon.Open()
                    Using sqlcmd = New SqlCommand("UPDATE supplierinvoice SET str_debug_data = @debugData WHERE id = @id", sqlCon)
                        sqlcmd.Parameters.AddWithValue("@debugData", debugData)
                        sqlcmd.Parameters.AddWithValue("@id", toSQLint(CStr(InvoiceId)))
                        sqlcmd.ExecuteNonQuery()
                    End Using
                End Using
            End If
        Catch ex As Exception
            log("Supplier invoice(invoice id = " & InvoiceId & "), Post process - Set debug data: " & ex.ToString())
        End Try

        'set result
        Try
            ' The result dictionary itself is assigned, replacing the empty seed from Process if
            ' one was made; SanityCheckInvoiceDates has already edited it in place.
            RecoveredAttributes = result
        Catch ex As Exception
            log("Supplier invoice(invoice id = " & InvoiceId & "), Post process - Set result: " & ex.ToString())
        End Try

        log("Done Processing Invoice " & InvoiceId)

    End Sub


    ''' <summary>
    ''' Keeps the invoice date from falling after the due date by swapping the two. When both parse
    ''' with DateTime.TryParse under the current culture, they compare as dates. Otherwise two
    ''' values of equal length compare as strings, which matches date order for yyyy-MM-dd text;
    ''' e.g. 2024-03-05 and 2024-02-28 are swapped. Values of different lengths, such as one empty
    ''' value, are left alone, and missing keys throw to the caller, which logs them.
    ''' </summary>
    Private Sub SanityCheckInvoiceDates(result As Dictionary(Of String, String))
        Try
            'Sanity checking that invoice date is less than due date
            Dim a As DateTime
            Dim b As DateTime
            If DateTime.TryParse(result("str_invoice_date"), a) And DateTime.TryParse(result("str_due_date"), b) Then
                If a > b Then
                    'Switchigng places
                    Dim temp = result("str_due_date")
                    result("str_due_date") = result("str_invoice_date")
                    result("str_invoice_date") = temp
                End If
            ElseIf result("str_invoice_date").Length = result("str_due_date").Length Then
                If result("str_invoice_date") > result("str_due_date") Then
                    'Switchigng places
                    Dim temp = result("str_due_date")
                    result("str_due_date") = result("str_invoice_date")
                    result("str_invoice_date") = temp
                End If
            End If
        Catch ex As Exception
            Dim msg = "Error in SanityCheckInvoiceDates"
            log(msg)
            Throw New Exception(msg, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Walks every pair of positive-scored total and VAT candidates and builds the VAT-to-total
    ''' ratio text for each pair with a positive total. Each key has . turned into , before parsing,
    ''' so the parse depends on the current culture's decimal separator.
    ''' </summary>
    Private Sub SanityCheckTotalsAndVats(totals As IOrderedEnumerable(Of KeyValuePair(Of String, Long)), vats As IOrderedEnumerable(Of KeyValuePair(Of String, Long)))
        Try
            Dim totalStr = String.Join(", ", totals.ToArray())
            Dim vatStr = String.Join(", ", vats.ToArray())
            Dim warnings = New List(Of String)
            For Each totalPair In totals
                Dim testTotal As Double
                If Double.TryParse(Replace(totalPair.Key, ".", ","), testTotal) Then
                    For Each vatPair In vats
                        Dim testVat As Double
                        If Double.TryParse(Replace(vatPair.Key, ".", ","), testVat) And testTotal > 0 Then
                            Dim quota = $"testVat / testTotal = {testVat}/{testTotal} = {testVat / testTotal}"
                        End If
                    Next
                End If
            Next

        Catch ex As Exception
            Dim msg = "Error in SanityCheckTotaleAndVats"
            log(msg)
            Throw New Exception(msg, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Removes duplicates while keeping first-occurrence order, e.g. {A, B, A} gives {A, B};
    ''' ArrayList.Contains makes the work quadratic in the list length.
    ''' </summary>
    Public Function Unique(list As String()) As String()
        Try
            Dim uniq As New ArrayList
            For Each item In list
                If Not uniq.Contains(item) Then
                    uniq.Add(item)
                End If
            Next
            Return CType(uniq.ToArray(GetType(String)), String())
        Catch ex As Exception
            Dim msg = "Error in Unique"
            log(msg)
            Throw New Exception(msg, ex)
        End Try
    End Function

    ''' <summary>
    ''' Scores one gram against the model's weighted tokens for a field. Each distinct gram token
    ''' starts at 0. For every model token present in the gram, that token is set to -1, which
    ''' excludes it from later credit. Every gram element still at 0 or above then gains that
    ''' token's weight, once per occurrence in the gram. E.g. gram (TOTALT, 1250,00, SEK) with
    ''' weights TOTALT 5 and SEK 2 gives 1250,00 = 7, and TOTALT = SEK = -1.
    ''' </summary>
    Private Function CalculateNgramPoints(item As String(), tokenFreqList As List(Of KeyValuePair(Of String, Integer))) As Dictionary(Of String, Integer)
        Try
            ' Create a Dictionary<string, int> from the list of string elements
            Dim tempTokens = Unique(item).ToList()
            ' ToDictionary throws on duplicate keys, so the gram is de-duplicated first.
            Dim pointsByToken As Dictionary(Of String, Integer) = tempTokens.ToDictionary(Function(s) s, Function(s) 0)

            ' Iterate through the ngram points
            For Each kvp As KeyValuePair(Of String, Integer) In tokenFreqList
                Dim token = kvp.Key
                Dim points = kvp.Value
                ' Model tokens count only when they equal a gram token exactly, so they must
                ' already be upper-case to score against PreProcess output.
                If pointsByToken.ContainsKey(token) Then
                    pointsByToken(token) = -1

                    ' Iterate through the current ngram
                    For Each item2 In item.ToList()
                        If pointsByToken(item2) >= 0 Then
                            pointsByToken(item2) += points
                        End If
                    Next
                End If
            Next
            Return pointsByToken
        Catch ex As Exception
            Dim msg = "Error in CalculateNgramPoints"
            log(msg)
            Throw New Exception(msg, ex)
        End Try
    End Function

End Class
End Namespace
