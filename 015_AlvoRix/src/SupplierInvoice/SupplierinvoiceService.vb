' Extracts and scores supplier-invoice data from OCR text. It matches a known supplier's payment
' and identity numbers, counts hits against a fraud list, and pulls workorder or project codes,
' reference numbers, totals, VAT amounts and dates out of the recognised text. Most extractors
' share one pattern: build a regular expression, scan the OCR string for whitespace-bounded
' matches, clean each match with a caller-supplied regex, then validate it with a rule or a
' database lookup. Helpers such as cleaning regexes, a Luhn check, an integer converter and a date
' formatter come in as parameters. Database methods either use the caller's open SqlConnection or
' open their own from a connection string.
Imports System.Text.RegularExpressions

Namespace SupplierInvoice
''' <summary>
''' Declares no fields, so each member works only from its arguments, the database and the log
''' folder, and members can be called in any order.
''' </summary>
Public Class SupplierinvoiceService
    ''' <summary>
    ''' Appends one timestamped line to a per-day file under the application's logs folder; every
    ''' exception, including a missing logs directory, is caught and ignored so logging cannot
    ''' interrupt the caller.
    ''' </summary>
    Public Sub log(logtext)
        Try

            Dim objWriter As IO.StreamWriter
            ' DateString gives the current date as text, so a new file name starts each day;
            ' AppendText creates the file when absent but not the folder.
            objWriter = IO.File.AppendText(AppDomain.CurrentDomain.BaseDirectory & "logs\rekylservice-" & DateString & ".log")
            objWriter.WriteLine(Now & " - " & logtext)
            objWriter.Close()

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Constructs a fresh T and returns the result of its Parse method; the constraint requires T
    ''' to derive from QrData and have a parameterless constructor.
    ''' </summary>
    Public Function QrParser(Of T As {QrData, New})(ByVal qrString As String) As T
        Dim qr As New T
        Return qr.Parse(qrString)
    End Function

    ''' <summary>
    ''' Scores how well args.supplier fits this invoice. Text hits add 2 each for bankgiro, plusgiro
    ''' and organisation number and 1 each for the two phones and the supplier number, at most 9. QR
    ''' hits add 10 for a matching giro account and 20 for a matching organisation number. Since
    ''' payment type is either BG or PG, at most one giro bonus applies, so the total is at most 39.
    ''' </summary>
    Public Function CalculateSupplierConfidence(ocrString As String, ByRef args As ProposedSupplierInputArgs,
                                                  ByRef qrData As SupplierinvoiceQrData) As ProposedSupplierData

        Dim ProposedSupplierConfidence As Integer = 0

        Dim nonDigitsRegEx As New Regex("\D")
        Dim nonLineBreakDigitsRegEx As New Regex("[^\d\n]")

        ' cleanOcrString keeps line feeds so a number can only match inside one line;
        ' digitsOnlyOcrString drops them too, so "12-34\n56" becomes "1234\n56" in the first and
        ' "123456" in the second. Only the supplier number is searched in the second.
        Dim cleanOcrString As String = nonLineBreakDigitsRegEx.Replace(ocrString, "")
        Dim digitsOnlyOcrString As String = nonDigitsRegEx.Replace(ocrString, "")

        ' Appending "" turns a Nothing field into an empty string before the replace; "5050-1055"
        ' becomes "50501055".
        Dim bgiro_clean As String = nonDigitsRegEx.Replace(args.supplier.str_bgiro & "", "")
        Dim pgiro_clean As String = nonDigitsRegEx.Replace(args.supplier.str_pgiro & "", "")
        Dim orgnr_clean As String = nonDigitsRegEx.Replace(args.supplier.str_organisation_number & "", "")
        Dim phone_clean As String = nonDigitsRegEx.Replace(args.supplier.str_telephone & "", "")
        Dim phone2_clean As String = nonDigitsRegEx.Replace(args.supplier.str_telephone2 & "", "")
        Dim suppliernum_clean As String = nonDigitsRegEx.Replace(args.supplier.str_number, "")

        ' The length test requires at least five digits, so empty or very short values cannot
        ' match almost anywhere; e.g. "50501055" scores 2 if it appears within one OCR line.
        If Len(bgiro_clean) > 4 And InStr(cleanOcrString, bgiro_clean) > 0 Then ProposedSupplierConfidence += 2
        If Len(pgiro_clean) > 4 And InStr(cleanOcrString, pgiro_clean) > 0 Then ProposedSupplierConfidence += 2
        If Len(orgnr_clean) > 4 And InStr(cleanOcrString, orgnr_clean) > 0 Then ProposedSupplierConfidence += 2
        If Len(phone_clean) > 4 And InStr(cleanOcrString, phone_clean) > 0 Then ProposedSupplierConfidence += 1
        If Len(phone2_clean) > 4 And InStr(cleanOcrString, phone2_clean) > 0 Then ProposedSupplierConfidence += 1
        If Len(suppliernum_clean) > 4 And InStr(digitsOnlyOcrString, suppliernum_clean) > 0 Then ProposedSupplierConfidence += 1

        ' The QR account is stripped to digits and must equal the supplier's cleaned giro exactly;
        ' ToUpper makes the "BG" and "PG" test case-insensitive.
        If qrData.str_payment_type.ToUpper = "BG" AndAlso nonDigitsRegEx.Replace(qrData.str_account, "") = bgiro_clean Then
            ProposedSupplierConfidence += 10
        End If
        If qrData.str_payment_type.ToUpper = "PG" AndAlso nonDigitsRegEx.Replace(qrData.str_account, "") = pgiro_clean Then
            ProposedSupplierConfidence += 10
        End If
        ' Runs only when the QR carries an organisation number; an exact digits-only match is the
        ' strongest signal, adding 20.
        If Not qrData.str_organisation_number.ToUpper = "" AndAlso nonDigitsRegEx.Replace(qrData.str_organisation_number, "") = orgnr_clean Then
            ProposedSupplierConfidence += 20
        End If

        Return New ProposedSupplierData With {
            .ProposedSupplierConfidence = ProposedSupplierConfidence,
            .Supplier = args.supplier
        }
    End Function

    ''' <summary>
    ''' Returns True only when there are no invoices with int_status 2 and both the gram and model
    ''' tables are empty. Each count is a separate query on the caller's open connection, and the
    ''' Object from ExecuteScalar is converted implicitly to Integer.
    ''' </summary>
    Public Function FullResetPredicate(ByVal conn As SqlClient.SqlConnection) As Boolean
        '======================== full reset check
        Dim proceed As Boolean = False
        Dim counts_settings As Integer = New SqlClient.SqlCommand("select COUNT(*) from supplierinvoice WHERE int_status = 2", conn).ExecuteScalar()
        Dim counts_gram As Integer = New SqlClient.SqlCommand("select COUNT(*) from supplierinvoice_gram", conn).ExecuteScalar
        Dim counts_model As Integer = New SqlClient.SqlCommand("select COUNT(*) from supplierinvoice_model", conn).ExecuteScalar
        If counts_settings = 0 And counts_gram = 0 And counts_model = 0 Then
            proceed = True
        End If
        Return proceed
    End Function

    ''' <summary>
    ''' Counts the supplier's invoices whose int_processed_for_training is NULL or 0; a Nothing
    ''' supplier number is sent as "" so the parameter always carries a string.
    ''' </summary>
    Public Function NumberOfInvoicesNotProcessed(ByVal strSupplierNumber As String, ByVal conn As SqlClient.SqlConnection) As Integer
        Dim sqlCmd As New SqlClient.SqlCommand("SELECT count(id) FROM supplierinvoice WHERE str_supplier_number = @str_supplier_number AND " & _
                                        "(int_processed_for_training is null OR int_processed_for_training = 0)", conn)
        sqlCmd.Parameters.AddWithValue("@str_supplier_number", If(strSupplierNumber, ""))
        Return sqlCmd.ExecuteScalar()
    End Function

    Private Function SetExtractedValues() As Boolean

    End Function

    ''' <summary>
    ''' Reads the QR property named fieldName by reflection and writes its text into sqlValues under
    ''' fieldName and under a derived "_auto_" key, overwriting either if present. An empty value
    ''' leaves the dictionary unchanged. Any error is swallowed and leaves sqlValues as it was, such
    ''' as an unknown property name (GetProperty gives Nothing) or a Nothing value.
    ''' </summary>
    Public Sub ApplyQrData(fieldName As String, ByVal qrData As SupplierinvoiceQrData, ByRef sqlValues As Dictionary(Of String, String))
        Try
            Dim type = GetType(SupplierinvoiceQrData)

            Dim fn_array() As String = fieldName.Split("_"c)
            ' Inserts "_auto_" after the first underscore-separated segment: "str_due_date" gives
            ' "str_auto_due_date"; a name without an underscore, e.g. "total", gives
            ' "total_auto_".
            Dim gt_fieldname As String = fn_array.First() & "_auto_" & (Join(fn_array.Skip(1).ToArray(), "_"))

            Dim str_filedata = type.GetProperty(fieldName).GetValue(qrData).ToString()

            If Not str_filedata = "" Then
                If sqlValues.ContainsKey(fieldName) Then
                    sqlValues(fieldName) = str_filedata
                Else
                    sqlValues.Add(fieldName, str_filedata)
                End If
                If sqlValues.ContainsKey(gt_fieldname) Then
                    sqlValues(gt_fieldname) = str_filedata
                Else
                    sqlValues.Add(gt_fieldname, str_filedata)
                End If
            End If

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Gathers office, company and, when a supplier number is given, imported_supplier values. They
    ''' go into a list of distinct non-empty values and a dictionary mapping each column name to its
    ''' first non-empty value. Tables are read in that order, so for repeated column names such as
    ''' str_address1, str_city, str_email or str_telephone the earlier table wins in the dictionary.
    ''' Each query has its own Try, so one failure keeps whatever the other queries collected.
    ''' </summary>
    Public Function GetDomainDataDictionary(ByVal conn As SqlClient.SqlConnection, ByVal strSupplierNumber As String) As DomainData
        Dim domainData As New List(Of String)
        Dim domainDataDict As New Dictionary(Of String, String)

        ' Each list is both the SELECT column list and the set of reader fields iterated below, so
        ' adding a column name here is enough to collect it.
        Dim str_fields_office As String = "str_address1,str_address2,str_postcode,str_city,str_telephone,str_telefax"
        Dim str_fields_company As String = "str_name,str_companyname,str_address1,str_address2,str_phone,str_fax,str_web,str_email,str_plusgiro,str_bankgiro,str_corporateidno,str_vatno"
        Dim str_fields_imported_supplier As String = "str_organisation_number,str_bgiro,str_pgiro,str_telephone,str_telephone2,str_name,str_mailing_address,str_zipcode,str_city,str_www,str_email,str_our_customer_number"
        Dim str_sql As String

        str_sql = "select " & str_fields_office & " from office"
        Dim sqlReader As SqlClient.SqlDataReader = Nothing
        Try
            sqlReader = New SqlClient.SqlCommand(str_sql, conn).ExecuteReader
            While sqlReader.Read()
                For Each fieldName As String In Split(str_fields_office, ",")
                    ' The DBNull test must run first through AndAlso, because comparing DBNull
                    ' with "" would throw; when several rows come back, later rows add new list
                    ' values but never replace dictionary entries.
                    If Not (IsDBNull(sqlReader(fieldName))) AndAlso sqlReader(fieldName) <> "" Then
                        If Not domainData.Contains(sqlReader(fieldName)) Then
                            domainData.Add(sqlReader(fieldName))
                        End If
                        If Not domainDataDict.ContainsKey(fieldName) Then
                            domainDataDict.Add(fieldName, sqlReader(fieldName))
                        End If
                    End If
                Next
            End While
            sqlReader.Close()
        Catch ex As Exception
        End Try

        sqlReader = Nothing
        str_sql = "select " & str_fields_company & " from company"
        Try
            sqlReader = New SqlClient.SqlCommand(str_sql, conn).ExecuteReader
            While sqlReader.Read()
                For Each fieldName As String In Split(str_fields_company, ",")
                    If Not (IsDBNull(sqlReader(fieldName))) AndAlso sqlReader(fieldName) <> "" Then
                        If Not domainData.Contains(sqlReader(fieldName)) Then
                            domainData.Add(sqlReader(fieldName))
                        End If
                        If Not domainDataDict.ContainsKey(fieldName) Then
                            domainDataDict.Add(fieldName, sqlReader(fieldName))
                        End If
                    End If
                Next
            End While
            sqlReader.Close()
        Catch ex As Exception
        End Try

        ' For a String, both Nothing and "" compare equal to Nothing, so the supplier query is
        ' skipped for either.
        If Not strSupplierNumber = Nothing And Not strSupplierNumber = "" Then
            str_sql = "select " & str_fields_imported_supplier & " from imported_supplier where str_number = @str_number"
            Dim sqlReader2 As SqlClient.SqlDataReader = Nothing
            Try
                Dim sqlCmd2 As New SqlClient.SqlCommand(str_sql, conn)
                sqlCmd2.Parameters.AddWithValue("@str_number", strSupplierNumber)
                sqlReader2 = sqlCmd2.ExecuteReader
                While sqlReader2.Read()
                    For Each fieldName As String In Split(str_fields_imported_supplier, ",")
                        If Not (IsDBNull(sqlReader2(fieldName))) AndAlso sqlReader2(fieldName) <> "" Then
                            If Not domainData.Contains(sqlReader2(fieldName)) Then
                                domainData.Add(sqlReader2(fieldName))
                            End If
                            If Not domainDataDict.ContainsKey(fieldName) Then
                                domainDataDict.Add(fieldName, sqlReader2(fieldName))
                            End If
                        End If
                    Next
                End While
                sqlReader2.Close()
            Catch ex As Exception
            End Try
        End If

        Return New DomainData With {
            .domainData = domainData,
            .domainDataDict = domainDataDict
        }
    End Function

    ''' <summary>
    ''' Replaces known domain values found in OCR text with their column-name keys, e.g. the
    ''' company's bankgiro becomes the text "str_bankgiro". Values shorter than four characters are
    ''' ignored. Longer values run first, so a long value is substituted before a shorter value
    ''' contained in it could split it.
    ''' </summary>
    Public Function ApplyDomainData(ByVal str_ocrdata As String, ByVal domainDataDict As Dictionary(Of String, String)) As String
        Dim str_ocrdata_substituted As String = str_ocrdata
        For Each kvp As KeyValuePair(Of String, String) In (From item In domainDataDict
                                                            Where item.Value.Length >= 4
                                                            Order By item.Value.Length Descending)
            ' Whitespace is removed from the value and re-allowed between every character by the
            ' \s* join below, so "123 45" matches "12345", "1 2 3 4 5" or "123 45".
            Dim kvpvalue As String = Regex.Replace(kvp.Value, "\s*", "")
            Dim eachCharInKvpValue(kvpvalue.Length - 1) As String
            For l As Integer = 0 To kvpvalue.Length - 1
                Dim thischar As String = kvpvalue(l)
                ' Look-alike characters are widened to bracket classes: the value "S01" yields the
                ' pieces "[5|S]", "[0|O|o]" and "[1|l|I]", so OCR text reading "5O1" still
                ' matches.
                Select Case kvpvalue(l)
                    Case "1"
                        thischar = "[1|l|I]"
                    Case "l"
                        thischar = "[1|l|I]"
                    Case "5"
                        thischar = "[5|S]"
                    Case "S"
                        thischar = "[5|S]"
                    Case "0"
                        thischar = "[0|O|o]"
                    Case "O"
                        thischar = "[0|O|o]"
                    Case "o"
                        thischar = "[0|O|o]"
                    Case Else
                        thischar = kvpvalue(l)
                End Select

                ' Only single characters can equal an entry here, so metacharacters from the value
                ' are escaped while the multi-character classes built above stay as written.
                Dim charsNeedingEscape As String() = {"\", "^", "$", ".", "|", "?", "*", "+", "(", ")", "[", "{"}
                If Array.IndexOf(charsNeedingEscape, thischar) <> -1 Then thischar = "\" & thischar

                eachCharInKvpValue(l) = thischar
            Next
            ' E.g. value "5560" becomes "[5|S]\s*[5|S]\s*6\s*[0|O|o]".
            Dim pattern As String = Join(eachCharInKvpValue, "\s*")
            ' IsMatch checks without word boundaries, but the replace adds \b on both sides, so a
            ' value embedded in a longer word is detected yet left unchanged. Each later, shorter
            ' value runs against the already substituted text.
            If Regex.IsMatch(str_ocrdata_substituted, pattern, RegexOptions.IgnoreCase) Then
                str_ocrdata_substituted = Regex.Replace(str_ocrdata_substituted, "\b" & pattern & "\b", kvp.Key, RegexOptions.IgnoreCase)
            End If
        Next
        Return str_ocrdata_substituted
    End Function

    ''' <summary>
    ''' Finds dash-separated numbers in the OCR text and maps each matched text to its
    ''' DigitsOnlyRegEx result. The caller's luhn10filter then prunes the dictionary, and candidates
    ''' that prefix another are dropped. Each stage wraps its error in a new exception naming that
    ''' stage.
    ''' </summary>
    Public Function GetLuhn10Candidates(ByVal str_ocrdata As String, ByVal DigitsOnlyRegEx As System.Text.RegularExpressions.Regex, ByVal luhn10filter As Func(Of Dictionary(Of String, String), Dictionary(Of String, String))) As Dictionary(Of String, String)
        Dim dict As New Dictionary(Of String, String)

        Try
            ' Matches 3 to 7 digits, a dash and 1 to 4 digits, each digit optionally preceded by
            ' one space, bounded by whitespace, e.g. " 5050-1055 ". Because the bounding
            ' whitespace is consumed and matches do not overlap, two numbers separated by a single
            ' space yield only the first.
            Dim mcs As MatchCollection = Regex.Matches(str_ocrdata, "\s(\d\s?){3,7}-(\s?\d){1,4}\s")

            Dim mcs2 As MatchCollection = Regex.Matches(str_ocrdata, "\sS\s?E\s?(\d\s?){10}0\s?1\s")
            For Each m As Match In mcs2
                Dim bankgiross As String = Replace(m.Value.Trim, " ", "")
            Next
            For Each m As Match In mcs
                ' Keys are the raw match text including the surrounding whitespace, so an
                ' identical number written the same way twice is added once.
                If Not dict.ContainsKey(m.Value) Then
                    dict.Add(m.Value, DigitsOnlyRegEx.Replace(m.Value, ""))
                End If
            Next

        Catch ex As Exception
            Throw New Exception("ERROR luhn 10: get candidates", ex)
        End Try

        Try
            ' The filter receives and returns the whole dictionary, and its result replaces dict,
            ' so it may drop or replace entries.
            dict = luhn10filter(dict)
        Catch ex3 As Exception
            Throw New Exception("ERROR luhn 10: filter", ex3)
        End Try

        'remove candidates that could be parts of the same number (008785561045900019246611***, 008785561045900019246611361,..)
        Dim toBeRemoved As New List(Of String)
        Try
            ' Keys are copied to a list before dict changes, and removals are collected and
            ' applied after the scan. A key is dropped when another key starts with its full text
            ' and continues. A key can be collected more than once; removing an already removed
            ' key just returns False.
            Dim candidates As List(Of String) = (From t In dict Select t.Key).ToList()
            For Each candidate As String In candidates
                For Each ctr As String In (From item In candidates Select item Where item <> candidate).ToArray()
                    If Regex.IsMatch(ctr, "^" & candidate & ".+") Then
                        toBeRemoved.Add(candidate)
                    End If
                Next
            Next
            For Each candiderToRemove As String In toBeRemoved
                dict.Remove(candiderToRemove)
            Next
        Catch ex2 As Exception
            Throw New Exception("ERROR luhn 10: removing duplicates", ex2)
        End Try

        Return dict

    End Function

    ''' <summary>
    ''' Opens its own connection from dsn and reads every supplier_fraud_list row. A point is added
    ''' the first time any listed organisation number, bankgiro or plusgiro appears in the given OCR
    ''' digits, so the score is 0 to 3. Each hit is logged after the first log line, which echoes
    ''' the input.
    ''' </summary>
    Public Function CalculateFraudScore(ByVal str_ocrdata_numbers_fraud As String, ByVal dsn As String, ByVal DigitsOnlyRegEx As Regex) As FraudScore
        Dim fraud_score_val As Integer
        Dim fraud_log_list As New List(Of String)
        fraud_log_list.Add("str_ocrdata_numbers_fraud: " & str_ocrdata_numbers_fraud)

        Dim sqlConn = New SqlClient.SqlConnection(dsn)
        sqlConn.Open()
        Dim sqlText As String

        'Check bgiro & pgiro & org.nr against fraud list
        sqlText = "SELECT str_organisation_number, str_bgiro, str_pgiro FROM supplier_fraud_list"
        Dim sqlCmd As SqlClient.SqlCommand = New SqlClient.SqlCommand(sqlText, sqlConn)
        Dim sqlReader As SqlClient.SqlDataReader = sqlCmd.ExecuteReader()
        Dim orgnr_found_bln As Boolean = False
        Dim bgiro_found_bln As Boolean = False
        Dim pgiro_found_bln As Boolean = False

        While sqlReader.Read()
            ' NULL columns become "", which makes the checks below skip that category for this
            ' row.
            Dim fraud_list_organisation_number As String = If(IsDBNull(sqlReader("str_organisation_number")), "", sqlReader("str_organisation_number"))
            Dim fraud_list_bgiro As String = If(IsDBNull(sqlReader("str_bgiro")), "", sqlReader("str_bgiro"))
            Dim fraud_list_pgiro As String = If(IsDBNull(sqlReader("str_pgiro")), "", sqlReader("str_pgiro"))

            '####################### orgnr #######################
            If Not orgnr_found_bln And Not fraud_list_organisation_number = "" Then
                ' A cell may hold several numbers; it is split on "och" when that text occurs,
                ' otherwise on commas.
                Dim sepChar As String = ","
                If fraud_list_organisation_number.IndexOf("och", StringComparison.Ordinal) <> -1 Then
                    sepChar = "och"
                End If

                For Each str_item As String In Regex.Split(fraud_list_organisation_number, sepChar) ' Or use here appopriate separator
                    ' Blank items, "&nbsp;" and "Uppgift saknas" are skipped.
                    If Not (Regex.IsMatch(str_item, "^\s*$|^&nbsp;$|^Uppgift\ssaknas$") Or str_item = "&nbsp;") Then
                        ' An item counts only with more than six digits. Its digits are then
                        ' searched as a regex anywhere in the OCR string, so "556012-3456" becomes
                        ' "5560123456" and scores if that run appears. Exit For stops after one
                        ' hit for the row, and the found flag keeps later rows from scoring this
                        ' category again.
                        If DigitsOnlyRegEx.Replace(str_item, "").Length > 6 And
                         Regex.IsMatch(str_ocrdata_numbers_fraud, Trim(DigitsOnlyRegEx.Replace(str_item, ""))) Then
                            fraud_score_val += 1
                            fraud_log_list.Add("org_num: " & Trim(DigitsOnlyRegEx.Replace(str_item, "")))
                            orgnr_found_bln = True
                            Exit For
                        End If
                    End If
                Next
            End If
            '####################### orgnr #######################


            '####################### bgiro #######################
            If Not bgiro_found_bln And Not fraud_list_bgiro = "" Then
                Dim sepChar As String = ","
                ' Giro cells split on periods when one is present, else on commas; the period is
                ' escaped because Regex.Split treats the separator as a pattern.
                If fraud_list_bgiro.IndexOf(".", StringComparison.Ordinal) <> -1 Then
                    sepChar = "\."
                End If

                For Each str_item As String In Regex.Split(fraud_list_bgiro, sepChar) ' Or use here appopriate separator
                    If Not (Regex.IsMatch(str_item, "^\s*$|^&nbsp;$|^Uppgift\ssaknas$") Or str_item = "&nbsp;") Then
                        If DigitsOnlyRegEx.Replace(str_item, "").Length > 6 And
                         Regex.IsMatch(str_ocrdata_numbers_fraud, Trim(DigitsOnlyRegEx.Replace(str_item, ""))) Then
                            fraud_score_val += 1
                            fraud_log_list.Add("bgiro: " & Trim(DigitsOnlyRegEx.Replace(str_item, "")))
                            bgiro_found_bln = True
                            Exit For
                        End If
                    End If
                Next
            End If
            '####################### bgiro #######################


            '####################### pgiro #######################
            If Not pgiro_found_bln And Not fraud_list_pgiro = "" Then
                ' Same splitting, filtering and matching as bankgiro, applied to plusgiro values,
                ' adding at most one point.
                Dim sepChar As String = ","
                If fraud_list_pgiro.IndexOf(".", StringComparison.Ordinal) <> -1 Then
                    sepChar = "\."
                End If

                For Each str_item As String In Regex.Split(fraud_list_pgiro, sepChar) ' Or use here appopriate separator
                    If Not (Regex.IsMatch(str_item, "^\s*$|^&nbsp;$|^Uppgift\ssaknas$") Or str_item = "&nbsp;") Then
                        If DigitsOnlyRegEx.Replace(str_item, "").Length > 6 And
                         Regex.IsMatch(str_ocrdata_numbers_fraud, Trim(DigitsOnlyRegEx.Replace(str_item, ""))) Then
                            fraud_score_val += 1
                            fraud_log_list.Add("pgiro: " & Trim(DigitsOnlyRegEx.Replace(str_item, "")))
                            pgiro_found_bln = True
                            Exit For
                        End If
                    End If
                Next
            End If
            '####################### pgiro #######################


        End While
        sqlReader.Close()
        sqlConn.Close()

        Return New FraudScore With {
            .Val = fraud_score_val,
            .FraudLogList = fraud_log_list
        }
    End Function

    ''' <summary>
    ''' Looks for a workorder or project code in the OCR values. In workorder mode it first tries
    ''' standalone numbers whose length fits the company's workorder ids and takes the first that
    ''' exists in workorderview, which gives both the workorder and its project. If no workorder was
    ''' found, it builds a project-code pattern from the format settings and project_project1 values
    ''' and takes the first candidate present in imported_project. ProjectFound is set True only on
    ''' a hit.
    ''' </summary>
    Public Function ExtractProject(ByVal dsn As String, ByVal project_format_without_dash As Integer, ByVal project_format_0_length As Integer, ByVal project_format_1_length As Integer, ByVal str_ocrdata_values As String, ByVal CleanNumericRegEx As System.Text.RegularExpressions.Regex, ByVal int_company As Integer, ByVal toSQLint As Func(Of Object, Integer), ByVal workorderMode As Boolean) As ProjectExtracted

        ' Using disposes the connection even when a query throws; readers are reassigned to one
        ' variable, so each is closed before the next command runs on this connection.
        Using sqlConn = New SqlClient.SqlConnection(dsn)
        sqlConn.Open()
        Dim strSQL As String

        Dim proj = New ProjectExtracted

        Dim sqlReader As SqlClient.SqlDataReader

        proj.Workorder = 0

        If workorderMode Then

            Dim maxId As String = ""

            strSQL = "select max(id) as maxid, min(id) as minid from workorder with(nolock) where int_company = " & int_company
            sqlReader = New SqlClient.SqlCommand(strSQL, sqlConn).ExecuteReader
            If sqlReader.Read() AndAlso Not IsDBNull(sqlReader("maxid")) Then
                ' Builds a digit pattern as long as the largest id, with positions beyond the
                ' smallest id's length optional; minid 57 and maxid 12345 give "\d\d\d?\d?\d?",
                ' i.e. 2 to 5 digits.
                Dim counter_len As Integer = Len(CStr(sqlReader("maxid")))
                For i As Integer = 1 To counter_len
                    maxId = maxId & "\d"
                    If i > Len(CStr(sqlReader("minid"))) Then maxId = maxId & "?"
                Next
                sqlReader.Close()

                Dim str_ocrdata_temp_search As String = ""
                ' The \s on both sides requires the number to stand alone rather than sit inside a
                ' longer digit run.
                Dim regex_temp_search As New Regex("\s" & maxId & "\s")

                Dim mcs_temp_search = regex_temp_search.Matches(str_ocrdata_values)
                For Each m_temp_search As Match In mcs_temp_search
                    If m_temp_search.Success Then

                        '=============================================================================================
                        'Without sql trim the leading zeros & leading plus or minus signs
                        'No single quotes (text values) needed in the sql statment if str_ocrdata_temp_search = integer
                        '=============================================================================================
                        'Before       After
                        '+3445        3445
                        '-3445        3445
                        '003445       3445
                        '00345        345

                        str_ocrdata_temp_search = Mid(str_ocrdata_values, m_temp_search.Index + 1, m_temp_search.Length)
                        str_ocrdata_temp_search = CleanNumericRegEx.Replace(str_ocrdata_temp_search, "")
                        ' The cleaned text goes through toSQLint before being placed in the SQL;
                        ' the first id that exists for the company is taken, which makes Workorder
                        ' non-zero and skips the project search below.
                        sqlReader = New SqlClient.SqlCommand("select id, str_project from workorderview with(nolock) where int_company = " & int_company & " and id = " & toSQLint(str_ocrdata_temp_search), sqlConn).ExecuteReader
                        If sqlReader.Read() Then
                            proj.Workorder = sqlReader("id")
                            proj.Project = sqlReader("str_project")
                            proj.ProjectFound = True
                            Exit For
                        End If
                        sqlReader.Close()

                    End If
                Next m_temp_search
            Else
                sqlReader.Close()
            End If

        End If

        ' Runs when workorder mode is off or found no existing workorder.
        If proj.Workorder = 0 Then

            Dim strRegExpProject As String = ""
            ' A zero format_without_dash selects dashed codes: prefix 10 or the previous, current
            ' or next two-digit year, a dash or middle dot, one project_project1 value, another
            ' separator and digits. With years yy-1, yy, yy+1 and values 1 and 2 the pattern is
            ' "(10|yy-1|yy|yy+1)(-|·)(1|2)(-|·)\d+".
            If toSQLint(project_format_without_dash) = 0 Then
                strRegExpProject = strRegExpProject & "(10|" & Year(Now) - 2000 - 1 & "|" & Year(Now) - 2000 & "|" & Year(Now) - 2000 + 1 & ")"
                strRegExpProject = strRegExpProject & "(-|·)"
                Dim sqlCmd As New SqlClient.SqlCommand("select int_no from object_value with(nolock) where int_property = (select id from object_property with(nolock) where str_name = 'project_project1')", sqlConn)
                sqlReader = sqlCmd.ExecuteReader()
                Dim str_no As String = ""
                While sqlReader.Read()
                    If Not str_no = "" Then
                        str_no = str_no & "|"
                    End If
                    str_no = str_no & sqlReader("int_no")
                End While
                strRegExpProject = strRegExpProject & "(" & str_no & ")"
                sqlReader.Close()
                strRegExpProject = strRegExpProject & "(-|·)" & "\d+"
            Else
                ' Otherwise codes are undashed: the right project_format_0_length characters of
                ' "0010" and of the three adjacent years, an optional space, and project_project1
                ' values left-padded with zeros to project_format_1_length. Then come another
                ' optional space and digits. Lengths 2 and 3 with value 7 give
                ' "(10|yy-1|yy|yy+1)\s?(007)\s?\d+".
                If toSQLint(project_format_0_length) > 0 Then
                    strRegExpProject = strRegExpProject & "(" & Right("0010", project_format_0_length) & "|" & Right("00" & Year(Now) - 1, project_format_0_length) & "|" & Right("00" & Year(Now), project_format_0_length) & "|" & Right("00" & Year(Now) + 1, project_format_0_length) & ")"
                End If
                strRegExpProject = strRegExpProject & "\s?"
                If toSQLint(project_format_1_length) > 0 Then
                    Dim sqlCmd As New SqlClient.SqlCommand("select int_no from object_value with(nolock) where int_property = (select id from object_property with(nolock) where str_name = 'project_project1')", sqlConn)
                    sqlReader = sqlCmd.ExecuteReader()
                    Dim str_no As String = ""
                    While sqlReader.Read()
                        If Not str_no = "" Then
                            str_no = str_no & "|"
                        End If
                        str_no = str_no & Right("0000" & sqlReader("int_no"), toSQLint(project_format_1_length))
                    End While
                    strRegExpProject = strRegExpProject & "(" & str_no & ")"
                    sqlReader.Close()
                End If
                strRegExpProject = strRegExpProject & "\s?"
                strRegExpProject = strRegExpProject & "\d+"
            End If

            Dim str_ocrdata_temp_search As String = ""
            Dim regex_temp_search As New Regex("\s" & strRegExpProject & "\s")

            Dim mcs_temp_search = regex_temp_search.Matches(str_ocrdata_values)
            For Each m_temp_search As Match In mcs_temp_search
                If m_temp_search.Success Then
                    ' Middle dots become dashes before CleanNumericRegEx runs, so both separator
                    ' styles lead to the same lookup text.
                    str_ocrdata_temp_search = Replace(Mid(str_ocrdata_values, m_temp_search.Index + 1, m_temp_search.Length), "·", "-")
                    str_ocrdata_temp_search = CleanNumericRegEx.Replace(str_ocrdata_temp_search, "")
                    ' Cleaned candidates of three characters or fewer are not looked up; the first
                    ' code that exists in imported_project for the company is kept.
                    If Len(str_ocrdata_temp_search) > 3 Then
                        Dim sqlCmdProject As New SqlClient.SqlCommand("select top 1 id from imported_project with(nolock) where int_company = " & int_company & " and str_code_of_project = @str_code_of_project", sqlConn)
                        sqlCmdProject.Parameters.AddWithValue("@str_code_of_project", str_ocrdata_temp_search)
                        sqlReader = sqlCmdProject.ExecuteReader
                        If sqlReader.Read() Then
                            proj.Project = str_ocrdata_temp_search
                            proj.ProjectFound = True
                            Exit For
                        End If
                        sqlReader.Close()
                    End If
                End If
            Next m_temp_search
        End If

        sqlConn.Close()

        Return proj
        End Using

    End Function
    ''' <summary>
    ''' Returns the longest Luhn-valid run of 8 to 16 digits. The first pass looks only at numbers
    ''' after "#" and skips one equal to supplierOrgnr. Only if that finds nothing,
    ''' whitespace-bounded numbers are tried without the organisation-number exclusion. Returns
    ''' Nothing when neither pass finds one.
    ''' </summary>
    Public Function ExtractOcrNumber(ByVal str_ocrdata_values As String, ByVal supplierOrgnr As String, ByVal DigitsOnlyRegEx As System.Text.RegularExpressions.Regex, ByVal luhn10 As Func(Of String, Boolean)) As String

        Dim str_ocrdata_temp_search As String
        Dim ext_ocr As String
        ' The whole match text, including "#" and spaces, is run through DigitsOnlyRegEx before
        ' the checks.
        Dim regex_temp_search As New Regex("#\s*(\d{8}\d?\d?\d?\d?\d?\d?\d?\d?)\s")

        Dim mcs_temp_search = regex_temp_search.Matches(str_ocrdata_values)
        For Each m_temp_search As Match In mcs_temp_search
            If m_temp_search.Success Then
                str_ocrdata_temp_search = DigitsOnlyRegEx.Replace(Mid(str_ocrdata_values, m_temp_search.Index + 1, m_temp_search.Length), "")
                ' Len of the still unassigned ext_ocr is 0, so the first valid candidate is taken;
                ' later ones replace it only when strictly longer, so among equal lengths the
                ' earliest wins. And evaluates all operands, so luhn10 runs for every match.
                If luhn10(str_ocrdata_temp_search) And Len(str_ocrdata_temp_search) > Len(ext_ocr) And Not str_ocrdata_temp_search = supplierOrgnr Then
                    ext_ocr = str_ocrdata_temp_search
                End If
            End If
        Next

        ' A Nothing string compares equal to "", so the fallback runs whenever the first pass kept
        ' nothing.
        If ext_ocr = "" Then
            Dim regex_temp_search2 As New Regex("\s(\d{8}\d?\d?\d?\d?\d?\d?\d?\d?)\s")
            mcs_temp_search = regex_temp_search2.Matches(str_ocrdata_values)
            For Each m_temp_search As Match In mcs_temp_search
                If m_temp_search.Success Then
                    str_ocrdata_temp_search = DigitsOnlyRegEx.Replace(Mid(str_ocrdata_values, m_temp_search.Index + 1, m_temp_search.Length), "")
                    If luhn10(str_ocrdata_temp_search) And Len(str_ocrdata_temp_search) > Len(ext_ocr) Then
                        ext_ocr = str_ocrdata_temp_search
                    End If
                End If
            Next
        End If
        Return ext_ocr
    End Function

    ''' <summary>
    ''' First scans "#"-prefixed amounts whose last part is "00" after whitespace, keeping the last
    ''' one of at least 25. Only if none qualifies does it accept amounts with a dot or comma and
    ''' two decimals, keeping the last match of any size. Each match is cleaned and divided by 100:
    ''' "#1 250 00 " reduced to "125000" gives 1250.
    ''' </summary>
    Public Function ExtractTotal(ByVal str_ocrdata_values As String, ByVal CleanNumericRegex As System.Text.RegularExpressions.Regex) As Decimal
        Dim myTotal As Decimal = 0
        Dim str_ocrdata_temp_search As String
        Dim regex_temp_search As New Regex("#\-?[1-9]\d?\d?(\s|\.|,)?\d?\d?\d?\s+00\s")
        Dim mcs_temp_search = regex_temp_search.Matches(str_ocrdata_values)
        For Each m_temp_search As Match In mcs_temp_search
            If m_temp_search.Success Then
                str_ocrdata_temp_search = Mid(str_ocrdata_values, m_temp_search.Index + 1, m_temp_search.Length)
                str_ocrdata_temp_search = (CDec(CleanNumericRegex.Replace(str_ocrdata_temp_search, "")) / 100)
                ' Amounts below 25 are ignored in this pass, and each qualifying later match
                ' overwrites the earlier one.
                If str_ocrdata_temp_search >= 25 Then
                    myTotal = str_ocrdata_temp_search
                End If
            End If
        Next m_temp_search

        If myTotal = 0 Then
            ' Accepts up to seven integer digits with optional space, dot or comma thousands
            ' separators, then a dot or comma and exactly two decimals, bounded by whitespace,
            ' e.g. " 1 234,50 " or " 1.234.567,89 ".
            Dim regex_temp_search2 As New Regex("\s\-?([1-9](\s|\s?\.\s?|,)?\d{3}(\s|\s?\.\s?|\s?,\s?)?\d{3}|[1-9]\d{2}(\s|\s?\.\s?|\s?,\s?)?\d{3}|[1-9]\d(\s|\s?\.\s?|\s?,\s?)?\d{3}|[1-9](\s|\s?\.\s?|\s?,\s?)?\d{3}|[1-9]\d{2}|[1-9]\d)\s?(\.|,)\s?\d\d\s")
            mcs_temp_search = regex_temp_search2.Matches(str_ocrdata_values)
            For Each m_temp_search As Match In mcs_temp_search
                If m_temp_search.Success Then
                    str_ocrdata_temp_search = Mid(str_ocrdata_values, m_temp_search.Index + 1, m_temp_search.Length)
                    str_ocrdata_temp_search = (CDec(CleanNumericRegex.Replace(str_ocrdata_temp_search, "")) / 100)
                    ' Unlike the first pass there is no minimum, and the last match in the text
                    ' wins.
                    myTotal = str_ocrdata_temp_search
                End If
            Next m_temp_search
        End If

        Return myTotal

    End Function

    ''' <summary>
    ''' Returns the first OCR amount within one unit of ProposedTotal times vatclass, or 0 if none.
    ''' The rounded expected VAT's digit count chooses which amount shapes are searched.
    ''' </summary>
    Public Function ExtractVatAmmount(ByVal vatclass As Double, ByVal ProposedTotal As Decimal, ByVal str_ocrdata_values As String, ByVal CleanNumericRegEx As System.Text.RegularExpressions.Regex) As Decimal

        Dim psVatamount As Decimal = 0

        Dim strExtrVatAmount As String = ""
        ' Each length accepts that digit count and the next, allowing optional separators in
        ' four-digit groups. E.g. total 1000 at 0.25 gives 250, three digits, so 3-digit and
        ' 4-digit amounts are tried. Lengths above 7 select no case and leave the pattern empty.
        Select Case Len(CStr(Math.Round(Math.Abs(ProposedTotal) * vatclass, 0)))
            Case 1
                strExtrVatAmount = "[1-9]|[1-9]\d"
            Case 2
                strExtrVatAmount = "[1-9]\d|[1-9]\d{2}"
            Case 3
                strExtrVatAmount = "[1-9]\d{2}|[1-9](\s|\.|,)?\d{3}"
            Case 4
                strExtrVatAmount = "[1-9](\s|\.|,)?\d{3}|[1-9]\d(\s|\.|,)?\d{3}"
            Case 5
                strExtrVatAmount = "[1-9]\d(\s|\.|,)?\d{3}|[1-9]\d{2}(\s|\.|,)?\d{3}"
            Case 6
                strExtrVatAmount = "[1-9]\d{2}(\s|\.|,)?\d{3}|[1-9](\s|\.|,)?\d{3}(\s|\.|,)?\d{3}"
            Case 7
                strExtrVatAmount = "[1-9](\s|\.|,)?\d{3}(\s|\.|,)?\d{3}"
        End Select
        ' Grouping the alternatives lets a single leading minus, required for negative totals,
        ' apply to all of them.
        If ProposedTotal < 0 Then
            strExtrVatAmount = "\-(" & strExtrVatAmount & ")"
        Else
            strExtrVatAmount = "(" & strExtrVatAmount & ")"
        End If

        Dim str_ocrdata_temp_search As String
        Dim regex_temp_search As New Regex("\s" & strExtrVatAmount & "\s?(\.|,)\s?\d\d")
        Dim mcs_temp_search As MatchCollection

        mcs_temp_search = regex_temp_search.Matches(str_ocrdata_values)
        For Each m_temp_search As Match In mcs_temp_search
            If m_temp_search.Success Then
                str_ocrdata_temp_search = Mid(str_ocrdata_values, m_temp_search.Index + 1, m_temp_search.Length)
                str_ocrdata_temp_search = CDec(CleanNumericRegEx.Replace(str_ocrdata_temp_search, "")) / 100
                ' Both bounds are exclusive, so an expected 250 accepts 249.01 through 250.99;
                ' Exit For returns the first such amount in text order.
                If str_ocrdata_temp_search < Convert.ToDouble(ProposedTotal) * vatclass + 1 And str_ocrdata_temp_search > Convert.ToDouble(ProposedTotal) * vatclass - 1 Then
                    psVatamount = str_ocrdata_temp_search
                    Exit For
                End If
            End If
        Next m_temp_search

        Return psVatamount

    End Function

    ''' <summary>
    ''' Collects distinct yyyyMMdd strings for dates in the previous, current or next year, written
    ''' after whitespace as yyMMdd, yyyyMMdd, yy-MM-dd or yyyy-MM-dd. A date is kept only when it
    ''' falls before today plus 100 days and addDateDashes turns it into a valid date. No boundary
    ''' follows the pattern, so a date may be the start of a longer digit run.
    ''' </summary>
    Public Function ExtractDates(ByVal str_ocrdata_values As String, ByVal CleanNumericRegEx As System.Text.RegularExpressions.Regex, ByVal addDateDashes As Func(Of Object, Object)) As ArrayList

        Dim extracted_dates_array As New ArrayList
        Dim str_ocrdata_temp_search As String
        ' Mid from position 3 takes a four-digit year's last two digits, giving three alternatives
        ' such as "yy-1|yy|yy+1".
        Dim yearOptions As String = Mid(Year(Now) - 1, 3) & "|" & Mid(Year(Now), 3) & "|" & Mid(Year(Now) + 1, 3)

        Dim regex_temp_search As New Regex("\s(20)?(" & yearOptions & ")((0[1-9]|1[012])(0[1-9]|[12][0-9]|3[01])|\-(0[1-9]|1[012])\-(0[1-9]|[12][0-9]|3[01]))")
        Dim mcs_temp_search As MatchCollection

        mcs_temp_search = regex_temp_search.Matches(str_ocrdata_values)
        For Each m_temp_search As Match In mcs_temp_search
            If m_temp_search.Success Then
                str_ocrdata_temp_search = Replace(CleanNumericRegEx.Replace(Mid(str_ocrdata_values, m_temp_search.Index + 1, m_temp_search.Length), ""), "-", "")
                ' Six-digit matches get the century "20", so every kept value is eight digits.
                If Len(str_ocrdata_temp_search) = 6 Then str_ocrdata_temp_search = "20" & str_ocrdata_temp_search
                str_ocrdata_temp_search = Mid(str_ocrdata_temp_search, 1, 4) & Mid(str_ocrdata_temp_search, 5, 2) & Mid(str_ocrdata_temp_search, 7, 2)

                ' The cut-off is today plus 100 days, converted to text with the current culture,
                ' dashes removed, and compared with the candidate as a string; Contains keeps each
                ' date once.
                If Not extracted_dates_array.Contains(str_ocrdata_temp_search) And str_ocrdata_temp_search < Replace(DateAdd("d", 100, Date.Now.Date), "-", "") And IsDate(addDateDashes(str_ocrdata_temp_search)) Then
                    extracted_dates_array.Add(str_ocrdata_temp_search)
                End If
            End If
        Next m_temp_search

        Return extracted_dates_array

    End Function

End Class
End Namespace
