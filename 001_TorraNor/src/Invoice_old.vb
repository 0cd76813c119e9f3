' Extracts invoice header fields from OCR text by scoring words that sit near tokens listed in a
' per-supplier model. ProcessBySupplier drives the main path. PreProcess uppercases the text,
' rewrites dates as YYYY-MM-DD, tokenizes, builds trigrams and step-1 pentagrams, and maps each
' token to the grams that contain it. ProcessBySupplier then gathers, for each model key, the
' grams holding that key's tokens, and PostProcess scores, validates and picks one value per
' attribute into RecoveredAttributes. The token, gram, map and filteredTokens fields are shared
' state, so these steps must run in this order. Database writes happen only when InvoiceId is not
' 1 and InMemory is False.
Imports System.Text.RegularExpressions
Imports System.Data.SqlClient
Imports System.IO
Imports System.Xml.Serialization

Public Class Invoice_old
  ''' <summary>
  ''' Both constructors set this to 1, and Tokenize and PostProcess treat 1 as "do not write to the
  ''' database", so a caller must assign the real id before processing if rows should be updated.
  ''' </summary>
  Public InvoiceId As Integer = 1
  Public InMemory As Boolean

  'The string representation of the invoice
  Public text As String

  'An array of each word in the invoices_old, dates are normalised to YYYY-MM-DD format
  Public tokens As String()

  ''' <summary>
  ''' Consecutive token triples built by TriGram; empty when there are fewer than three tokens.
  ''' </summary>
  Public trigrams As List(Of String())

  ''' <summary>
  ''' Filled by NGram, which PreProcess calls with n = 5 and step 1, so each entry is five
  ''' consecutive tokens.
  ''' </summary>
  Public pentagrams As List(Of String())

  'Raw input
  Private ocr_data As String

  ''' <summary>
  ''' Model key to the grams containing any of that key's model tokens; built by Process or
  ''' ProcessBySupplier and read by PostProcess, whose attribute name is the key's first "-"
  ''' segment.
  ''' </summary>
  Private filteredTokens As Dictionary(Of String, List(Of String()))

  ''' <summary>
  ''' Attribute key to chosen value, with "" when no candidate survived; PostProcess replaces the
  ''' whole dictionary.
  ''' </summary>
  Public RecoveredAttributes As Dictionary(Of String, String)

  'The money format found in the invoice document
  Private moneyFormat As String = ""

  'Debug
  Public debugData As String = ""
  ''' <summary>
  ''' Attribute key to {type, pattern}; PostProcess only uses index 1, keeping a gram only if one of
  ''' its tokens matches the pattern. The invoice number pattern needs at least two digits, so
  ''' "A12-345" passes and "7" does not.
  ''' </summary>
  Private ReadOnly header As Dictionary(Of String, String()) =
        New Dictionary(Of String, String()) From {
          {"str_type_of_invoice", New String() {"string", ".+"}},
          {"str_supplier_number", New String() {"string", ".+"}},
          {"str_supplier_name", New String() {"string", ".+"}},
          {"str_customer_number", New String() {"string", ".+"}},
          {"str_invoice_number", New String() {"string", "^[a-öA-Ö]?\d+[-]?\d+$"}},
          {"str_organisation_number", New String() {"string", ".+"}},
          {"str_profit_centre", New String() {"string", ".+"}},
          {"int_constructionvat", New String() {"integer", ".+"}},
          {"dec_total", New String() {"decimal", ".+"}},
          {"dec_vat_amount", New String() {"decimal", ".+"}},
          {"str_invoice_date", New String() {"date", ".+"}},
          {"str_due_date", New String() {"date", ".+"}}
        }

  'Maps each token with trigrams containing token
  Private tokenTrigramMap As Dictionary(Of String, List(Of String()))
  ''' <summary>
  ''' Maps each token with pentagrams containing token
  ''' </summary>
  Private tokenPentagramMap As Dictionary(Of String, List(Of String()))

  ''' <summary>
  ''' Stores the raw OCR text; nothing is parsed until PreProcess runs. Passing inMemory = True
  ''' keeps both database updates from running.
  ''' </summary>
  Public Sub New(ByVal ocr As String, Optional inMemory As Boolean = False)
    Me.ocr_data = ocr
    Me.InvoiceId = 1
    Me.InMemory = inMemory
  End Sub

  ''' <summary>
  ''' Only the id is assigned here; ocr_data stays Nothing.
  ''' </summary>
  Public Sub New(targets As Dictionary(Of String, String))
    InvoiceId = 1
  End Sub

  ''' <summary>
  ''' Builds overlapping triples: tokens A B C D give (A,B,C) and (B,C,D). With fewer than three
  ''' tokens the loop bound is negative and the list stays empty.
  ''' </summary>
  Private Sub TriGram(Optional save As Boolean = False)
    Dim list As New List(Of String())

    For i = 0 To tokens.Count - 3
      list.Add({tokens(i), tokens(i + 1), tokens(i + 2)})
    Next

    Me.trigrams = list
  End Sub

  ''' <summary>
  ''' The span of one gram is n + (n-1)(s-1) tokens, and the loop stops where the last gram still
  ''' fits. For 7 tokens with n = 5 and s = 1, the span is 5 and token_index runs 0 to 2, giving
  ''' three grams. With s = 2 the span is 9 and the picked words are every second token. The result
  ''' always overwrites pentagrams.
  ''' </summary>
  Private Sub NGram(ByVal n As Integer, s As Integer)
    Dim list As New List(Of String())
    For token_index = 0 To tokens.GetUpperBound(0) - (n + (n - 1) * (s - 1)) + 1
      Dim pentaGram As New List(Of String)
      For n_gram_index = 0 To n - 1
        pentaGram.Add(tokens(token_index + (n_gram_index * s)))
      Next

      list.Add(pentaGram.ToArray)
    Next

    Me.pentagrams = list
  End Sub

  ''' <summary>
  ''' Tokens come from Data_Old.Tokenize on the already normalised text, so PreProcess must set text
  ''' first.
  ''' </summary>
  Public Sub Tokenize()
    tokens = Data_Old.Tokenize(text).ToArray()

    If Not Me.InvoiceId = 1 And Not Me.InMemory Then
      Using con As New SqlConnection(dsn)
      con.Open()

      Dim xmlSerializer As XmlSerializer
      Dim writer = New StringWriter()
      xmlSerializer = New XmlSerializer(GetType(List(Of String)))

      ' The token array is stored as an XML-serialised List(Of String) in the row's str_tokens
      ' column.
      xmlSerializer.Serialize(writer, tokens.ToList())

      Dim newString As String = writer.ToString()

      Dim command =
        New SqlCommand(
          "UPDATE supplierinvoice SET str_tokens = @tokens WHERE id = @id", con)
      command.Parameters.AddWithValue("@tokens", newString)
      command.Parameters.AddWithValue("@id", InvoiceId)
      command.ExecuteNonQuery()

      con.Close()
      End Using
    End If
  End Sub
  ''' <summary>
  ''' Only tokens that occur in at least one gram become keys, so a lookup for any other token fails
  ''' ContainsKey and callers skip it. A gram holding the same token twice is still added only once
  ''' for that token.
  ''' </summary>
  Private Sub CreateTokenGramMap()
    tokenTrigramMap = New Dictionary(Of String, List(Of String()))

    ' Each distinct token is visited once, so each of its grams is added once. Cost grows with
    ' tokens times grams.
    For Each token As String In tokens.Distinct()
      For Each trigram As String() In trigrams
        If trigram.Contains(token) Then
          If Not tokenTrigramMap.ContainsKey(token) Then
            tokenTrigramMap.Add(token, New List(Of String()))
          End If

          tokenTrigramMap(token).Add(trigram)
        End If
      Next
    Next

    tokenPentagramMap = New Dictionary(Of String, List(Of String()))

    For Each token As String In tokens.Distinct()
      For Each pentagram As String() In pentagrams
        If pentagram.Contains(token) Then
          If Not tokenPentagramMap.ContainsKey(token) Then
            tokenPentagramMap.Add(token, New List(Of String()))
          End If

          tokenPentagramMap(token).Add(pentagram)
        End If
      Next
    Next
  End Sub

  ''' <summary>
  ''' Removes two-character backslash-n sequences without inserting a space, so words on either side
  ''' join. It then uppercases everything. The later steps depend on this order: dates first, then
  ''' tokens, then grams, then the maps.
  ''' </summary>
  Private Sub PreProcess()
    ' Unescape
    text = Regex.Replace(ocr_data, "\\n", "").ToUpper()

    'Normalise dates to format YYYY-MM-DD

    'Set up month conversion

    Dim monthDic = New Dictionary(Of String, Integer) From {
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
          {"december", 12}
        }

    'Match dates
    Dim matches =
          Regex.Matches(text.ToLower(),
                        "(\d{1,2})\s(jan|feb|mar|apr|maj|jun|jul|aug|sep|okt|nov|dec|januari|februari|mars|april|maj|juni|juli|augusti|september|oktober|november|december)\s((\d{4})|(\d{2}))")
    ' Matches come from a lowercase copy, but each replacement runs on the uppercase text using
    ' the uppercased match. The match holds only digits, letters and spaces, so it acts as a
    ' literal pattern, and every occurrence of the same date is replaced in one pass.
    For Each match As Match In matches

      Dim groups As GroupCollection = match.Groups

      'groups[0] complete match
      'groups[1] day
      'groups[2] month
      'groups[3] year

      Dim day As Integer = Integer.Parse(groups(1).Value)
      Dim month As Integer = Integer.Parse(monthDic(groups(2).Value))
      ' A two-digit year is expanded to four digits. Example: "5 maj 2021" becomes "2021-05-05".
      Dim year As String = System.Globalization.CultureInfo.InvariantCulture.Calendar.ToFourDigitYear(Integer.Parse(groups(3).Value)).ToString()

      ' Month and day are zero-padded to two digits. For example, "12 okt 99" gives day 12 and
      ' month 10, and the invariant calendar expands 99 to 1999, producing "1999-10-12".
      If month < 10 Then
        year &= "-0" & month
      Else
        year &= "-" & month
      End If

      If day < 10 Then
        year &= "-0" & day
      Else
        year &= "-" & day
      End If

      text = Regex.Replace(text, groups(0).Value.ToUpper(), year).ToUpper()
    Next

    Tokenize()

    TriGram()

    NGram(5, 1)

    CreateTokenGramMap()
  End Sub

  ''' <summary>
  ''' Checks the raw OCR for an amount bounded by whitespace. The comma-thousands, dot-decimal form
  ''' (" 1,234.50 ") is tested first and wins if both forms occur. moneyFormat stays "" if neither
  ''' is found, and it only appears in the debug text.
  ''' </summary>
  Private Sub DetectAttributesFormat()
    Dim cpy = ocr_data

    'Detect money format
    Dim money1 As String = "\s\d{1,3}(,\d{3})*\.\d{2}\s"
    Dim money2 As String = "\s\d{1,3}(\.\d{3})*,\d{2}\s"

    If Regex.IsMatch(cpy, money1) Then
      moneyFormat = "\d{1,3}(,\d{3})*\.\d{2}"
    ElseIf Regex.IsMatch(cpy, money2) Then
      moneyFormat = "\d{1,3}(\.\d{3})*,\d{2}"
    End If
  End Sub

  ''' <summary>
  ''' Works from model.index rather than a supplier index and looks up only trigrams. It does not
  ''' call PostProcess, so RecoveredAttributes ends as the header keys, each mapped to "".
  ''' </summary>
  Public Sub Process(ByRef model As Model_Old)
    Me.PreProcess()

    RecoveredAttributes = New Dictionary(Of String, String)

    For Each parameter As KeyValuePair(Of String, String()) In header
      If Not RecoveredAttributes.ContainsKey(parameter.Key) Then
        RecoveredAttributes.Add(parameter.Key, "")
      End If
    Next

    filteredTokens = New Dictionary(Of String, List(Of String()))

    ' Keys with an empty token list are skipped before being added, so they never appear in
    ' filteredTokens here.
    For Each entry As KeyValuePair(Of String, List(Of KeyValuePair(Of String, Integer))) In model.index
      If entry.Value.Count = 0 Then
        Continue For
      End If

      Dim topscore = entry.Value(0)
      Dim topscore70 As Decimal = topscore.Value*0.7

      If Not filteredTokens.ContainsKey(entry.Key) Then
        filteredTokens.Add(entry.Key, New List(Of String()))
      End If

      For Each item As KeyValuePair(Of String, Integer) In entry.Value

        Dim token = item.Key.ToUpper()
        Dim weight = item.Value

        ' Model tokens are uppercased because the token maps were built from the uppercased text.
        If tokenTrigramMap.ContainsKey(token) Then
          filteredTokens(entry.Key).AddRange(tokenTrigramMap(token))
        End If
      Next
    Next
  End Sub

  ''' <summary>
  ''' This is the full pipeline: preprocess, collect grams per model key for this supplier, then
  ''' PostProcess to score and store the result. A supplierId missing from model.indexBySupplier
  ''' throws before any gram is collected.
  ''' </summary>
  Public Sub ProcessBySupplier(ByRef model As Model_Old, supplierId As String)
    'Pre processing
    PreProcess()

    'Filter tokens
    filteredTokens = New Dictionary(Of String, List(Of String()))
    Dim log As New List(Of String)

    For Each entry As KeyValuePair(Of String, List(Of KeyValuePair(Of String, Integer))) _
      In model.indexBySupplier(supplierId)

      log.Add("(" & entry.Key & ", " & entry.Value.Count & ")")

      ' Keys look like "dec_total-3-1": segment 0 is the attribute, segment 1 the gram size and
      ' segment 2 the step. toSQLint turns the last two into numbers.
      Dim parts() As String = Split(entry.Key, "-")

      Dim nGrams As Integer = toSQLint(parts(1))
      Dim jump As Integer = toSQLint(parts(2))

      log.Add(nGrams & " : " & jump)

      ' The key is added before the empty check, so every model key appears in filteredTokens,
      ' even with an empty list; PostProcess then skips lists with one gram or fewer.
      If Not filteredTokens.ContainsKey(entry.Key) Then
        filteredTokens.Add(entry.Key, New List(Of String()))
      End If

      If entry.Value.Count = 0 Then
        Continue For
      End If

      If Not filteredTokens.ContainsKey(entry.Key) Then
        filteredTokens.Add(entry.Key, New List(Of String()))
      End If

      For Each item As KeyValuePair(Of String, Integer) In entry.Value
        Dim token = item.Key.ToUpper()
        Dim weight = item.Value

        ' Only the "3","1" and "5","2" combinations collect grams, from the trigram and pentagram
        ' maps respectively. Any other combination leaves the key's list empty.
        If nGrams = 3 And jump = 1 And tokenTrigramMap.ContainsKey(token) Then
          filteredTokens(entry.Key).AddRange(tokenTrigramMap(token))
        End If

        If nGrams = 5 And jump = 2 And tokenPentagramMap.ContainsKey(token) Then
          filteredTokens(entry.Key).AddRange(tokenPentagramMap(token))
        End If
      Next
    Next

    PostProcess(model, supplierId)
  End Sub

  ''' <summary>
  ''' Formats each gram as "(a,b,c)" and returns them as an array.
  ''' </summary>
  Private Function CompileTrigramsToLog(gramList As List(Of String())) As Array
    Dim trigramList As New List(Of String)

    For Each ngram As String() In gramList
      trigramList.Add("(" & String.Join(",", ngram) & ")")
    Next

    Return trigramList.ToArray()
  End Function

  ''' <summary>
  ''' For each attribute, candidates are ordered by summed points, highest first, and written as
  ''' "(token, points)" pairs.
  ''' </summary>
  Private Function CompileIndexToLog(index As Dictionary(Of String, Dictionary(Of String, Long))) As String
    Dim logString As String = ""

    'Sort the individual entries when compiling the log
    Dim sortedDic As New List(Of String)

    For Each item In index
      'Sort the words by point
      Dim sorted = (From entry In item.Value Order By entry.Value Descending).ToDictionary(
                    Function(pair) pair.Key, Function(pair) pair.Value)
      Dim sortedList As New List(Of String)

      For Each entry As KeyValuePair(Of String, Long) In sorted
        sortedList.Add($"({entry.Key}, {entry.Value})")
      Next

      ' In a VB string "\n" is two literal characters, not a line break; the actual breaks come
      ' from the vbCrLf added below.
      Dim piece = $"[:{item.Key.ToUpper}: {String.Join(",", sortedList.ToArray())}]\n"

      sortedDic.Add(piece)
    Next

    logString &=
    "=========== INDEX: LIST OF TOKENS AND THE POINTS GIVEN TO THE TOKENS BY THE MODEL AND ON MODELED INVOICE TRIGRAMS ===========" &
    vbCrLf

    For Each listItem As String In sortedDic
      logString &= listItem & vbCrLf & vbCrLf
    Next

    Return logString
  End Function

  ''' <summary>
  ''' Sorts by the chosen value as text, descending, not by attribute; for example "2021-06-30"
  ''' sorts above "2021-05-31".
  ''' </summary>
  Private Function CompileResToLog(res As Dictionary(Of String, String)) As String
    Dim logString As String = ""

    Dim sortedDic As New List(Of String)

    Dim sorted = (From entry In res Order By entry.Value Descending).ToDictionary(
                  Function(pair) pair.Key, Function(pair) pair.Value)

    For Each entry As KeyValuePair(Of String, String) In sorted
      sortedDic.Add($"({entry.Key}, {entry.Value})")
    Next

    logString &=
    "=========== RESULT: LIST OF THE WINNING DATAPOINT IN EACH INVOICE ATTRIBUTE ===========" & vbCrLf

    For Each item In sortedDic
      logString &= item & vbCrLf & vbCrLf
    Next

    Return logString
  End Function

  ''' <summary>
  ''' Produces "(a,b,c),(d,e,f)" with no line breaks.
  ''' </summary>
  Private Function compileNGramToLog(ngrams As List(Of String())) As String
    Dim ngramsAsStrings As List(Of String) = (From ngram As String() In ngrams Select $"({String.Join(",", ngram)})").ToList()

    Return String.Join(",", ngramsAsStrings)
  End Function

  ''' <summary>
  ''' Lists each model key in the model's own order as ":KEY: token: weight, ...".
  ''' </summary>
  Private Function CompileModelToLog(ByRef model As Model_Old, supplierId As String) As String
    Dim logString As String = ""

    Dim list = model.indexBySupplier(supplierId)
    Dim sortedDic As New List(Of String)

    For Each entry As KeyValuePair(Of String, List(Of KeyValuePair(Of String, Integer))) _
      In list

      Dim token = entry.Key
      Dim tokenList = entry.Value

      Dim sub_log As New List(Of String)

      For Each item As KeyValuePair(Of String, Integer) In tokenList
        sub_log.Add($"{item.Key}: {item.Value}")
      Next

      sortedDic.Add(":" & token.ToUpper() & ": " & String.Join(", ", sub_log.ToArray()))
    Next

    logString &=
    "=========== MODEL: LIST OF TOKENS FOR GIVING OUT POINTS WHEN PROCESSING A NEW INVOICE ===========" & vbCrLf

    For Each item In sortedDic
      logString &= item & vbCrLf & vbCrLf
    Next

    Return logString
  End Function

  ''' <summary>
  ''' For every model token, lists the grams of this invoice that contain it, with trigram keys and
  ''' pentagram keys written in separate sections.
  ''' </summary>
  Private Function MapModelTokensWithNGramsToLog(ByRef model As Model_Old, supplierId As String) As String
    Dim logString As String = "NGRAMS PER TOKEN IN MODEL" & vbCrLf
    Dim trigramString As String = ""
    Dim pentagramString As String = ""

    Dim trigramList As New List(Of String())
    Dim pentagramList As New List(Of String())

    'loop through token=>list[tokenString, points]-pairs
    For Each entry As KeyValuePair(Of String, List(Of KeyValuePair(Of String, Integer))) _
          In model.indexBySupplier(supplierId)

      Dim nGrams As String = Split(entry.Key, "-")(0)  ' no of words in each n-gram
      ' For the key "dec_total-3-1", this joins segments 1 and 2 into "31", which selects
      ' trigrams; every other value goes to pentagrams.
      Dim jump As String = Split(entry.Key, "-")(1) & Split(entry.Key, "-")(2)  ' size of jump between words in ngram

      If jump = "31" Then  ' if we're dealing with trigrams
        'log token found in model
        trigramString &= entry.Key & vbCrLf
        For Each item As KeyValuePair(Of String, Integer) In entry.Value
          Dim ngramList As List(Of String()) = ngramsWithToken(item.Key, jump)

          'Log all ngrams containing the token
          trigramString &= item.Key & "(" & item.Value & "): " & compileNGramToLog(ngramList) & vbCrLf

          'keep all found ngrams for overall ngramlist
          trigramList.AddRange(ngramList)
        Next
      Else
        'log token found in model
        pentagramString &= entry.Key & vbCrLf
        For Each item As KeyValuePair(Of String, Integer) In entry.Value
          Dim ngramList As List(Of String()) = ngramsWithToken(item.Key, jump)

          'Log all ngrams containing the token
          pentagramString &= item.Key & "(" & item.Value & "): " & compileNGramToLog(ngramList) & vbCrLf

          'keep all found ngrams for overall ngramlist
          pentagramList.AddRange(ngramList)
        Next
      End If
    Next

    logString &= trigramString & vbCrLf
    logString &= pentagramString & vbCrLf

    Return logString
  End Function

  ''' <summary>
  ''' Scans the whole gram list instead of the precomputed maps. The Contains test is exact and
  ''' case-sensitive, so a model token that is not uppercase finds no gram.
  ''' </summary>
  Private Function ngramsWithToken(ByRef token As String, gramType As String) As List(Of String())
    Dim foundGrams As New List(Of String())
    Dim selectedGramList As List(Of String())
    If gramType = "31" Then  ' if we're dealing with trigrams
      selectedGramList = Me.trigrams
    Else
      selectedGramList = Me.pentagrams
    End If

    For Each gram As String() In selectedGramList
      If gram.Contains(token) Then
        foundGrams.Add(gram)
      End If
    Next

    Return foundGrams
  End Function

  ''' <summary>
  ''' Runs in stages: score candidate tokens per attribute, validate and pick one value per
  ''' attribute, swap dates if needed, build the debug text, save it, then publish the result. Each
  ''' stage has its own Try, so later stages still run after an earlier one fails.
  ''' </summary>
  Private Sub PostProcess(ByRef model As Model_Old, supplierId As String)
    'Attributes present in the modeled invoice
    Dim attributeNames As List(Of String)

    MelroroCommon.logNoNewline("PostProcess")

    ' Filter tokens
    MelroroCommon.logNoNewline("Filter tokens")
    ' filteredTokens: Token for each attribute

    ' Filter results
    Dim filteredRes As List(Of String())

    ' Dictionary with token for each parameter and it's count
    Dim supportedRes = New Dictionary(Of String, Dictionary(Of String, Long))

    Try
      For Each item As KeyValuePair(Of String, List(Of String())) In filteredTokens
        ' A key whose first segment is not in header throws here, and the outer catch ends the
        ' whole scoring loop, keeping only the scores summed so far.
        Dim parameter = Split(item.Key, "-")(0)
        Dim result = item.Value

        Dim supportedScores As String() = header(parameter)

        If Not supportedRes.ContainsKey(parameter) Then
          supportedRes.Add(parameter, New Dictionary(Of String, Long))
        End If

        ' Lists with zero or one gram leave the attribute with an empty score table. Otherwise
        ' only grams holding a token that matches the attribute's pattern are kept.
        If result.Count <= 1 Then
          Continue For
        End If

        'Remove results with too low point
        filteredRes = (From item2 As String() In result Select item2).Where(
                       Function(item2 As String()) (From item3 As String In item2 Select item3 _
                         ).Where(Function(item3 As String) Regex.IsMatch(item3, supportedScores(1))).Count() > 0).ToList()

        'Loop through filtered tokens
        For Each s As String() In filteredRes
          'Count found tokens

          Dim addScores = CalculateNgramPoints(s, model.indexBySupplier(supplierId)(item.Key))

          ' Each pattern-matching token in the gram adds the points CalculateNgramPoints gave it.
          ' A matching token that is itself a model token gets -1, so it loses a point.
          For Each addToken In s
            If Regex.IsMatch(addToken, supportedScores(1)) Then
              If Not supportedRes(parameter).ContainsKey(addToken) Then
                supportedRes(parameter).Add(addToken, 0)
              End If
              supportedRes(parameter)(addToken) += addScores(addToken)
            End If
          Next
        Next
      Next
    Catch ex As Exception
      log("Supplier invoice(invoice id = " & InvoiceId & "), Try to add copy")
    End Try

    ' The order is required: the invoice number check reads both dates, and the VAT check reads
    ' dec_total, so those must already be in res.
    attributeNames = New List(Of String) From _
   {"dec_total", "dec_vat_amount", "str_invoice_date", "str_due_date", "str_invoice_number", _
    "str_organisation_number", "int_constructionvat", "str_customer_number", _
    "str_profit_centre", "str_supplier_name", "str_supplier_number"}

    Dim res As Dictionary(Of String, String)

    MelroroCommon.logNoNewline("Get the token with highest count")

    ' Get the token with highest count
    res = New Dictionary(Of String, String)
    Me.debugData = ""
    Try
      For Each attr As String In attributeNames
        Dim result As New List(Of String)
        Dim maxCount As Integer = 0
        ' This dictionary shadows the tokens field. It holds surviving candidates and their summed
        ' scores for the current attribute only.
        Dim tokens = New Dictionary(Of String, Integer)

        ' Counts the number of valid tokens; an attribute that no model key produced has none.
        For Each entry As KeyValuePair(Of String, Long) In If(supportedRes.ContainsKey(attr), supportedRes(attr), New Dictionary(Of String, Long))
          Dim value As String = entry.Key
          Dim valueCount As Long = entry.Value
          Dim testItem = True

          Select Case attr
            Case "str_invoice_number"

              ' Rejects an all-zero value or a value equal to either chosen date.
              If _
                Regex.IsMatch(value, "^0+$") Or res("str_invoice_date") = value Or res("str_due_date") = value _
                Then
                testItem = False
              End If
            Case "dec_vat_amount"
              Dim tmtotal As Decimal = moneyToDecimal(res("dec_total"))
              Dim tmvat As Decimal = moneyToDecimal(value)

              ' Found total with no vat
              If tmtotal <> 1 AndAlso _
                  (Not Regex.IsMatch(res("dec_total").Trim(), "^\d{1,3}(,\d{3})*\.")) AndAlso _
                      (Not Regex.IsMatch(res("dec_total").Trim(), "^\d{1,3}(\.\d{3})*,")) AndAlso _
                          (Not Regex.IsMatch(res("dec_total").Trim(), "^\d{1,3}(\s\d{3})*\.")) AndAlso _
                              (Not Regex.IsMatch(res("dec_total").Trim(), "^\d{1,3}(\s\d{3})*,")) Then

              End If

              ' With a found total, VAT above 30% of it is rejected: for a total of 1000, 300
              ' passes and 301 fails. When tmtotal is 1, only the absolute limits apply.
              If tmtotal = 1 Then
                'This is the case when no total is found
                If (Regex.IsMatch(value, "\d{3} [1-9]{2}")) Or (tmvat = 0) Or (tmvat > 1000000000) Or _
                   (tmvat > 0 And tmvat <= 1) Then

                  testItem = False
                End If
              ElseIf (Regex.IsMatch(value, "\d{3} [1-9]{2}")) Or (tmvat = 0) OrElse (tmvat > tmtotal*0.3) _
                     Or (tmvat > 0 And tmvat <= 1) Then
                testItem = False
              End If

            Case "dec_total"
              ' Common OCR confusions are mapped to digits before validation: "5OO" becomes "500".
              ' The cleaned text becomes the candidate key, so "5OO" and "500" add into one score.
              value =
                  Regex.Replace(Regex.Replace(Regex.Replace(value, "[I|l]", "1"), "S", "5"), "[o|O]", "0")
              Dim tmvat As Decimal = moneyToDecimal(value)

              ' valid total
              If _
               Regex.IsMatch(value, "^\d{3} [0-9][1-9]$") Or Regex.IsMatch(value, "[a-öA-Ö\-\:]") Or _
               Regex.IsMatch(value, "^[\s*]?0") Or _
               moneyToDecimal(value) = 0 Or tmvat > 1000000000 Or tmvat <= 1 Then
                testItem = False
              End If

            Case "str_organisation_number"
              ' Contains characters other than numbers
              ' Len: 16
              ' Norwegian organisation numbers have 9 digits
              Dim tstStr = MelroroCommon.numbers(value)
              ' Only pure digit strings of 6 to 25 characters that give a non-empty
              ' MelroroCommon.numbers result pass.
              If Regex.IsMatch(value, "[^\d]") Or tstStr = "" Or value.Length > 25 Or _
                 value.Length < 6 Then
                testItem = False
              End If

            Case "str_invoice_date"
              'Invalid date formats
              'YYYY-MM:DD
              If Not validDate(value) Then
                testItem = False
              End If

            Case "str_due_date"
              'No match on date regex
              'YYYY-MM:DD
              If Not validDate(value) Then
                testItem = False
              End If
          End Select

          If testItem Then
            Try
              ' Scores are Long but this dictionary holds Integer, so a sum outside the Integer
              ' range throws; the catch then drops that candidate.
              If Not tokens.ContainsKey(value) Then
                tokens.Add(value, valueCount)
              Else
                tokens(value) += valueCount
              End If
            Catch ex As Exception
              log("Supplier invoice(invoice id = " & InvoiceId & "), Try to add copy")
            End Try
          End If
        Next

        ' Contains characters other than numbers
        ' Len: 16
        ' Norwegian organisation numbers have 9 digits
        If attr = "str_organisation_number" Then

          ' When at least one candidate passes luhn10, only those candidates compete; if none
          ' pass, all remain.
          Dim digitorgs = New Dictionary(Of String, Integer)
          For Each tt As KeyValuePair(Of String, Integer) In tokens
            If MelroroCommon.luhn10(tt.Key) Then
              digitorgs.Add(tt.Key, tt.Value)
            End If
          Next
          ' The number is valid: Take highest riktig~
          Dim mx = 0
          For Each tt As KeyValuePair(Of String, Integer) In tokens
            If tt.Value > mx Then
              mx = tt.Value
            End If
          Next
          If digitorgs.Count > 0 Then
            tokens.Clear()
            For Each tt As KeyValuePair(Of String, Integer) In digitorgs
              tokens.Add(tt.Key, tt.Value)
            Next
          End If
        End If

        '_ Grabs the highest count tokens
        For Each entry As KeyValuePair(Of String, Integer) In tokens
          ' maxCount starts at 0, so negative scores never win, but zero scores can. Ties keep the
          ' first tied entry in enumeration order; for example, with {"500":7,"450":7} the result
          ' is "500".
          If entry.Value > maxCount Then
            maxCount = entry.Value
          End If
        Next
        For Each entry As KeyValuePair(Of String, Integer) In tokens
          If entry.Value = maxCount Then
            result.Add(entry.Key)
          End If
        Next

        '_ Creates a list of tokenstring and entrycount, "tokenstring: entrycount", (logging purposes?)
        Dim q = From item2 In tokens Select $"{item2.Key}: {item2.Value}"

        ''_ If there is at least one non-supported token in the result add that to the result
        If result.Count = 0 Then
          ' No surviving candidate gives "", so every listed attribute has a key in res.
          res.Add(attr, "")
        Else
          res.Add(attr, result(0).ToString)
        End If
      Next


      Try
        ' Sanity check: Check that the total in invoice equaly the sum of filtered totals~
        '_            Check that filtered total > sum(other filtered totals)
        '_ Answer question: is there a ifferent total - total in same relation
        Dim sums = supportedRes("dec_total").Where(Function(pair As KeyValuePair(Of String, Long)) pair.Value > 0).OrderByDescending( _
                                                   Function(pair As KeyValuePair(Of String, Long)) pair.Value)
        Dim sumVats = supportedRes("dec_vat_amount").Where(Function(pair As KeyValuePair(Of String, Long)) pair.Value > 0) _
                    .OrderByDescending(Function(pair As KeyValuePair(Of String, Long)) pair.Value)

        SanityCheckTotalsAndVats(sums, sumVats)
      Catch ex As Exception
        log(String.Format("Error in sanity check"))
      End Try

      ' SanityCheckInvoiceDates changes res in place, so any swap carries into
      ' RecoveredAttributes.
      Try
        'Add time check
        SanityCheckInvoiceDates(res)
      Catch ex As Exception
        log(String.Format("Error sanity checking invoice dates {0} {1} {2}", ex.Message, ex.InnerException?.Message,
                          ex.StackTrace))
      End Try

      ' Add debug data
      Try
        ' Sections are appended in a fixed order: money format, scored index, model, result, raw
        ' OCR, grams per model token, and then all trigrams and all pentagrams.
        debugData &= "Precumed money format: " & moneyFormat & vbCrLf & vbCrLf

        'final result index
        debugData &= CompileIndexToLog(supportedRes)
        debugData &= vbCrLf
        debugData &= vbCrLf

        'model log
        debugData &= CompileModelToLog(model, supplierId)
        debugData &= vbCrLf
        debugData &= vbCrLf

        'final result 
        debugData &= CompileResToLog(res)
        debugData &= vbCrLf
        debugData &= vbCrLf

        debugData &= "================================= OCR ================================="
        debugData &= ocr_data
        debugData &= vbCrLf
        debugData &= vbCrLf

        'result log
        debugData &= MapModelTokensWithNGramsToLog(model, supplierId)
        debugData &= vbCrLf
        debugData &= vbCrLf

        debugData &= compileNGramToLog(trigrams)
        debugData &= vbCrLf
        debugData &= vbCrLf
        debugData &= compileNGramToLog(pentagrams)
      Catch ex As Exception
        log("Supplier invoice(invoice id = " & InvoiceId & "), Post process debugdata assignment: " & ex.ToString)
      End Try

      ' Any successful build includes the section banners, which together exceed 150 characters,
      ' so shorter text means the section above failed early.
      If debugData.Length < 150 Then ' This should not happen, there should at the least be info about the model

        log("No debug data(invoice id = " & InvoiceId & ")")
      End If
    Catch ex As Exception
      log("Supplier invoice(invoice id = " & InvoiceId & "), Post process: " & ex.ToString)
    End Try

    ' Like Tokenize, this write skips in-memory invoices and the default id, and it runs even
    ' when processing above failed.
    Try
      ' Save this to database
      If Not Me.InvoiceId = 1 And Not Me.InMemory Then
        ' The debug text goes to str_debug_data on the same row that Tokenize updates.
        Using con As New SqlConnection(dsn)
          con.Open()
          Dim command As New SqlCommand("UPDATE supplierinvoice SET str_debug_data = @debugData WHERE id = @id", con)
          command.Parameters.AddWithValue("@debugData", debugData)
          command.Parameters.AddWithValue("@id", InvoiceId)
          command.ExecuteNonQuery()
          con.Close()
        End Using
      End If
    Catch ex As Exception
      log("Supplier invoice(invoice id = " & InvoiceId & "), Post process - Set debug data: " & ex.ToString)
    End Try

    ' If the attribute stage failed part way, res may be missing some attributes, and that partial
    ' dictionary is still published.
    Try
      ' Save result to object
      RecoveredAttributes = res
    Catch ex As Exception
      log("Supplier invoice(invoice id = " & InvoiceId & "), Post process - Set result: " & ex.ToString)
    End Try

    log("Done Processing Invoice " & InvoiceId)
  End Sub

  ''' <summary>
  ''' If both dates parse under the current culture, a due date before the invoice date causes a
  ''' swap. If either fails to parse, strings of equal length are compared as text, which orders
  ''' YYYY-MM-DD values correctly: "2021-06-30" as invoice date with "2021-05-31" as due date are
  ''' swapped.
  ''' </summary>
  Private Sub SanityCheckInvoiceDates(result As Dictionary(Of String, String))
    Dim invoiceDate As DateTime
    Dim dueDate As DateTime
    If Date.TryParse(result("str_invoice_date"), invoiceDate) And Date.TryParse(result("str_due_date"), dueDate) Then
      If invoiceDate > dueDate Then
        Dim dum As String = result("str_due_date")
        result("str_due_date") = result("str_invoice_date")
        result("str_invoice_date") = dum
      End If
    ElseIf result("str_invoice_date").Length = result("str_due_date").Length AndAlso _
        result("str_invoice_date") > result("str_due_date") Then
      Dim dum As String = result("str_due_date")
      result("str_due_date") = result("str_invoice_date")
      result("str_invoice_date") = dum
    End If
  End Sub

  ''' <summary>
  ''' Each positive total is paired with each VAT candidate after "." is replaced by "," for
  ''' culture-dependent parsing. Their ratio is compared with 0.25, 0.12 and 0.06, using a strict
  ''' tolerance below 0.05; for example, 250/1000 = 0.25 is close enough, while 170/1000 sits
  ''' exactly 0.05 from 0.12 and is not.
  ''' </summary>
  Private Sub SanityCheckTotalsAndVats(totals As IOrderedEnumerable(Of KeyValuePair(Of String, Long)),
                                       vats As IOrderedEnumerable(Of KeyValuePair(Of String, Long)))
    Dim totalstr = String.Join(", ", totals.ToArray())
    Dim vatsstr = String.Join(", ", vats.ToArray())
    Dim res As New List(Of String)
    For Each total As KeyValuePair(Of String, Long) In totals
      Dim testTotal As Double
      If Double.TryParse(Replace(total.Key, ".", ","), testTotal) Then
        For Each vat As KeyValuePair(Of String, Long) In vats
          Dim testVat As Double
          If Double.TryParse(Replace(vat.Key, ".", ","), testVat) And testTotal > 0 Then
            Dim sumstring As String = String.Format("testVat / testTotal = {0}/{1} = {2}", testVat, testTotal,
                                                    testVat/testTotal)

            If (Math.Abs(testVat/testTotal - 0.25) < 0.05 Or Math.Abs(testVat/testTotal - 0.12) < 0.05 Or _
                Math.Abs(testVat/testTotal - 0.06) < 0.05) Then
            End If
          End If
        Next
      End If
    Next
  End Sub

  ''' <summary>
  ''' Removes duplicates while keeping first-seen order. ArrayList.Contains makes the cost quadratic
  ''' in gram length, which stays small for grams.
  ''' </summary>
  Private Function Unique(list As String()) As String()
    Dim uniqueArray As New ArrayList()
    For Each entry As String In list
      If Not uniqueArray.Contains(entry) Then
        uniqueArray.Add(entry)
      End If
    Next

    Return uniqueArray.ToArray(GetType(String))
  End Function

  ''' <summary>
  ''' Each distinct gram token starts at 0. For every model token found in the gram, that token is
  ''' set to -1, and its weight is added to every gram position still at or above 0. For example,
  ''' with the gram ("ATT","BETALA","1200") and weights ATT 2 and BETALA 3, the result is ATT -1,
  ''' BETALA -1 and 1200 5. A token occurring twice in the gram gets the weight twice.
  ''' </summary>
  Private Function CalculateNgramPoints(item As String(),
                                        tokenFreqList As List(Of KeyValuePair(Of String, Integer))) As _
    Dictionary(Of String, Integer)
    ' Find unique items in gram
    Dim uniqueItemsDict = Unique(item).ToList().ToDictionary(Function(s) s, Function(s) 0)

    For Each entry As KeyValuePair(Of String, Integer) In tokenFreqList
      Dim token As String = entry.Key
      Dim count As Integer = entry.Value
      ' For each token, if unique and -1, let -1
      If uniqueItemsDict.ContainsKey(token) Then
        uniqueItemsDict(token) = -1
        ' For each token, if >= 0, add count
        For Each s As String In item.ToList()

          If uniqueItemsDict(s) >= 0 Then
            uniqueItemsDict(s) += count
          End If
        Next
      End If
    Next

    Return uniqueItemsDict
  End Function
End Class
