' Holds two independent checks for supplier invoices. FraudCheck walks the rows of an open
' SqlDataReader of supplier records and closes the reader after the last row. It adds one point
' for each of the organisation number, bgiro and pgiro fields whose cleaned value appears in the
' OCR number text. parseQRData pulls a brace-delimited key:value block out of QR text and maps
' known keys onto invoice field names, then normalises invoice type, credit amounts and dates. The
' two methods share no state.
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions


Namespace SupplierInvoice.Actions
Public Class Analysis

    ''' <summary>
    ''' FraudCheck fills this in after reading every row. When any step throws, FraudCheck throws
    ''' and returns no result.
    ''' </summary>
    Public Class FraudAnalysisResult
        Property IsFraud As Boolean
        Property Score As Integer
    End Class

    ''' <summary>
    ''' The reader must be open and positioned before its first row, and each row needs the
    ''' str_organisation_number, str_bgiro and str_pgiro columns, or the lookup throws and the
    ''' exception is rethrown. Every row is read even after all three flags are set.
    ''' </summary>
    Public Function FraudCheck(suppliersDataReader As SqlDataReader, DigitsOnlyRegex As Regex, str_ocrdata_numbers_fraud As String) As FraudAnalysisResult

        Dim analysisResult = New FraudAnalysisResult()
        Try

            Dim fraudScore = 0

            ' Each flag stops further parts and later rows from scoring that field again, so Score
            ' is at most 3.
            Dim supplierOCR_organisationNumberMatch As Boolean = False
            Dim supplierOCR_bgiroMatch As Boolean = False
            Dim supplierOCR_pgiroMatch As Boolean = False
            While suppliersDataReader.Read

                ' DBNull becomes an empty string, which the If tests below skip.
                Dim supplierOCR_organisationNumber As String = If(IsDBNull(suppliersDataReader("str_organisation_number")), "", suppliersDataReader("str_organisation_number"))
                Dim supplierOCR_bgiro As String = If(IsDBNull(suppliersDataReader("str_bgiro")), "", suppliersDataReader("str_bgiro"))
                Dim supplierOCR_pgiro As String = If(IsDBNull(suppliersDataReader("str_pgiro")), "", suppliersDataReader("str_pgiro"))

                If supplierOCR_organisationNumberMatch = False And Not supplierOCR_organisationNumber = "" Then

                    Dim supplierornr_split = ","
                    ' Several numbers in one field are split on the word och when it appears,
                    ' otherwise on commas. For example, 5560001111 och 5560002222 gives two parts,
                    ' each with a stray space that Trim removes later.
                    If supplierOCR_organisationNumber.IndexOf("och", StringComparison.Ordinal) <> -1 Then supplierornr_split = "och"
                    Dim supplierOCR_organisationNumber_Array = Regex.Split(supplierOCR_organisationNumber, supplierornr_split)

                    For Each supplier_ornr_part In supplierOCR_organisationNumber_Array

                        ' Blank parts and the "&nbsp;" and "Uppgift saknas" placeholders are
                        ' skipped.
                        If Not (Regex.IsMatch(supplier_ornr_part, "^\s*$|^&nbsp;$|^Uppgift\ssaknas$") Or supplier_ornr_part = "&nbsp;") Then


                            ' Whatever DigitsOnlyRegex matches is removed first. The remaining
                            ' text must be longer than six characters and is then used as a
                            ' pattern against the OCR text, so it scores when it occurs anywhere
                            ' in that text. And does not short-circuit, so the match runs even
                            ' when the length test fails.
                            If DigitsOnlyRegex.Replace(supplier_ornr_part, "").Length > 6 And Regex.IsMatch(str_ocrdata_numbers_fraud, Trim(DigitsOnlyRegex.Replace(supplier_ornr_part, ""))) Then
                                fraudScore = fraudScore + 1
                                supplierOCR_organisationNumberMatch = True
                                Exit For
                            End If
                        End If
                    Next
                End If

                If supplierOCR_bgiroMatch = False And Not supplierOCR_bgiro = "" Then

                    Dim supplierornr_split = ","
                    ' The dot is escaped because an unescaped dot in Regex.Split would match every
                    ' character.
                    If supplierOCR_bgiro.IndexOf(".", StringComparison.Ordinal) <> -1 Then supplierornr_split = "\."
                    Dim supplierOCR_bgiro_Array = Regex.Split(supplierOCR_bgiro, supplierornr_split)

                    For Each supplier_bgiro_part In supplierOCR_bgiro_Array

                        If Not (Regex.IsMatch(supplier_bgiro_part, "^\s*$|^&nbsp;$|^Uppgift\ssaknas$") Or supplier_bgiro_part = "&nbsp;") Then


                            If DigitsOnlyRegex.Replace(supplier_bgiro_part, "").Length > 6 And Regex.IsMatch(str_ocrdata_numbers_fraud, Trim(DigitsOnlyRegex.Replace(supplier_bgiro_part, ""))) Then
                                fraudScore = fraudScore + 1
                                supplierOCR_bgiroMatch = True
                                Exit For
                            End If
                        End If
                    Next
                End If

                If supplierOCR_pgiroMatch = False And Not supplierOCR_pgiro = "" Then

                    Dim supplierornr_split = ","
                    If supplierOCR_pgiro.IndexOf(".", StringComparison.Ordinal) <> -1 Then supplierornr_split = "\."
                    Dim supplierOCR_pgiro_Array = Regex.Split(supplierOCR_pgiro, supplierornr_split)

                    For Each supplier_pgiro_part In supplierOCR_pgiro_Array

                        If Not (Regex.IsMatch(supplier_pgiro_part, "^\s*$|^&nbsp;$|^Uppgift\ssaknas$") Or supplier_pgiro_part = "&nbsp;") Then


                            If DigitsOnlyRegex.Replace(supplier_pgiro_part, "").Length > 6 And Regex.IsMatch(str_ocrdata_numbers_fraud, Trim(DigitsOnlyRegex.Replace(supplier_pgiro_part, ""))) Then
                                fraudScore = fraudScore + 1
                                supplierOCR_pgiroMatch = True
                                Exit For
                            End If
                        End If
                    Next

                End If

            End While

            ' The reader is consumed and closed here, so the caller cannot read it again.
            suppliersDataReader.Close()

            ' One matching field is enough to set IsFraud, and Score counts how many of the three
            ' fields matched.
            analysisResult.IsFraud = fraudScore > 0
            analysisResult.Score = fraudScore

        Catch ex As Exception
            ' Throw without an argument keeps the original stack trace.
            Throw
        End Try
        Return analysisResult
    End Function

    ''' <summary>
    ''' supplierFields is the caller's dictionary and may gain an str_auto_bgiro or str_auto_pgiro
    ''' entry. The returned dictionary holds only values parsed from the QR text.
    ''' </summary>
    Public Function parseQRData(QRString As String, ByRef supplierFields As Dictionary(Of String, String)) As Dictionary(Of String, String)
        ' Keeps only the first {...} block, so any text around it is dropped. With no block,
        ' QRString becomes empty and the method returns an empty dictionary.
        QRString = Regex.Match(QRString, "\{((""\w+"":""?.*""?)[,]?)+\}").Value

        Dim QRKeys As String() = (From match As Match In Regex.Matches(QRString, """(\w+)"":") Select match.Groups(1).Value).ToArray
        ' Keys and values come from two separate scans and are paired only by position. For
        ' {"tp":2,"iref":"123"} the keys are tp and iref and the values are :2 and :"123". A bare
        ' colon also counts as a value.
        Dim QRValues As String() = (From match As Match In Regex.Matches(QRString, "(:-?\d+(\.\d+)?|:""[^""]*""|:)") Select match.Groups(0).Value).ToArray
        Dim QRDataResult As New Dictionary(Of String, String)

        If QRString = "" Then Return QRDataResult

        ' Each QR key maps to the comma-separated invoice fields it fills, and an empty mapping
        ' means the value is stored nowhere.
        Dim supplierQRFields = New Dictionary(Of String, String) From {
            {"uqr", ""},
            {"tp", "str_auto_type_of_invoice,str_type_of_invoice"},
            {"cc", ""},
            {"iref", "str_invoice_number,str_auto_invoice_number"},
            {"cr", "str_credit_number"},
            {"idt", "str_auto_invoice_date,str_invoice_date"},
            {"ddt", "str_due_date,str_auto_due_date"},
            {"due", "dec_total,dec_auto_total"},
            {"cur", "str_currency_code,str_auto_currency_code"},
            {"vat", "dec_auto_vat_amount,dec_vat_amount"},
            {"vh", ""},
            {"vm", ""},
            {"vl", ""},
            {"bc", ""}
            }

        Dim addSupplierQRFields = New Dictionary(Of String, String) From {
        {"cid", ""},
        {"nme", "str_supplier_name,str_auto_supplier_name"},
        {"adr", ""},
        {"pt", "str_payment_type,str_auto_payment_type"},
        {"acc", "str_account,str_auto_account"}
        }

        'Define datatype for qrfields.
        Dim QRFieldDataTypes As New Dictionary(Of String, String) From {
            {"uqr", "str"},
            {"tp", "str"},
            {"pt", "str"},
            {"acc", "str"},
            {"iref", "str"},
            {"cr", "str"},
            {"idt", "str"},
            {"ddt", "str"},
            {"due", "dec"},
            {"cur", "str"},
            {"vat", "dec"},
            {"cid", "str"},
            {"nme", "str"}
            }

        ' Only keys in QRFieldDataTypes are processed, so cc, vh, vm, vl, bc and adr are skipped.
        ' This loop sits outside any Try, so a repeated key (which makes Add throw) or a
        ' non-numeric dec value ends the call with an exception.
        For i As Int32 = 0 To QRKeys.Length - 1

            ' Strips the colon and surrounding quotes, so :"123" becomes 123.
            Dim value As String = QRValues(i).Trim(":").Trim(Chr(34))
            Dim key = QRKeys(i)
            Dim listOfFields As New List(Of String)

            If QRFieldDataTypes.ContainsKey(key) Then

                If supplierQRFields.ContainsKey(key) Then listOfFields = supplierQRFields(key).Split(",").ToList
                ' addSupplierQRFields is checked second, so it wins for a key present in both
                ' tables.
                If addSupplierQRFields.ContainsKey(key) Then listOfFields = addSupplierQRFields(key).Split(",").ToList


                If QRFieldDataTypes(key) = "str" Then
                    value = value
                ElseIf QRFieldDataTypes(QRKeys(i)) = "dec" Then
                    ' CDec parses with the current culture, and the result is stored back as text.
                    value = CDec(value)
                End If

                For Each head In (From t In listOfFields Where Not t = "")

                    QRDataResult.Add(head, value)

                Next

            End If

        Next

        Try
            ' This step reads supplierFields, not the QR result. A BG or PG payment type copies
            ' str_account, minus any word-colon-space prefix, so BG: 123-4567 is stored as
            ' 123-4567. Any failure, such as a missing str_account or an entry already present, is
            ' ignored.
            If supplierFields.ContainsKey("str_payment_type") Then
                If supplierFields("str_payment_type") = "BG" Then

                    Dim accountValue = Regex.Replace(supplierFields("str_account"), "\w+:\s", "")
                    supplierFields.Add("str_auto_bgiro", accountValue)
                ElseIf supplierFields("str_payment_type") = "PG" Then
                    Dim accountValue = Regex.Replace(supplierFields("str_account"), "\w+:\s", "")
                    supplierFields.Add("str_auto_pgiro", accountValue)
                End If
            End If

        Catch ex As Exception
        End Try

        'Changing type of invoice to K or F

        Try


            ' Type 1 becomes F and type 2 becomes K in both type fields. For K, minus signs are
            ' removed, so -250.00 becomes 250.00. The paired auto fields exist because one QR key
            ' fills both.
            If QRDataResult.ContainsKey("str_type_of_invoice") Then
                If QRDataResult("str_type_of_invoice") = "1" Then
                    QRDataResult("str_type_of_invoice") = "F"
                    QRDataResult("str_auto_type_of_invoice") = "F"
                ElseIf QRDataResult("str_type_of_invoice") = "2" Then
                    QRDataResult("str_type_of_invoice") = "K"
                    QRDataResult("str_auto_type_of_invoice") = "K"
                    If QRDataResult.ContainsKey("dec_total") Then
                        QRDataResult("dec_total") = Replace(QRDataResult("dec_total"), "-", "")
                        QRDataResult("dec_auto_total") = Replace(QRDataResult("dec_auto_total"), "-", "")
                    End If
                    If QRDataResult.ContainsKey("dec_vat_amount") Then
                        QRDataResult("dec_vat_amount") = Replace(QRDataResult("dec_vat_amount"), "-", "")
                        QRDataResult("dec_auto_vat_amount") = Replace(QRDataResult("dec_auto_vat_amount"), "-", "")
                    End If
                End If
            End If

        Catch ex As Exception
        End Try

        'change date format to yyyy-mm-dd
        Try

            ' An eight-character value becomes its first four characters, a hyphen, characters
            ' five and six, a hyphen, then characters seven and eight. Errors in this block are
            ' ignored.
            If QRDataResult.ContainsKey("str_due_date") Then
                QRDataResult("str_due_date") = Mid(QRDataResult("str_due_date"), 1, 4) & "-" & Mid(QRDataResult("str_due_date"), 5, 2) & "-" & Mid(QRDataResult("str_due_date"), 7, 2)
            End If
            If QRDataResult.ContainsKey("str_auto_due_date") Then
                QRDataResult("str_auto_due_date") = Mid(QRDataResult("str_auto_due_date"), 1, 4) & "-" & Mid(QRDataResult("str_auto_due_date"), 5, 2) & "-" & Mid(QRDataResult("str_auto_due_date"), 7, 2)
            End If

            If QRDataResult.ContainsKey("str_auto_invoice_date") Then
                QRDataResult("str_auto_invoice_date") = Mid(QRDataResult("str_auto_invoice_date"), 1, 4) & "-" & Mid(QRDataResult("str_auto_invoice_date"), 5, 2) & "-" & Mid(QRDataResult("str_auto_invoice_date"), 7, 2)
            End If

            If QRDataResult.ContainsKey("str_invoice_date") Then
                QRDataResult("str_invoice_date") = Mid(QRDataResult("str_invoice_date"), 1, 4) & "-" & Mid(QRDataResult("str_invoice_date"), 5, 2) & "-" & Mid(QRDataResult("str_invoice_date"), 7, 2)
            End If

        Catch ex As Exception

        End Try

        Return QRDataResult
    End Function

End Class
End Namespace
