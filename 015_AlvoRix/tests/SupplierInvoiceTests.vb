Imports System.Text.RegularExpressions
Imports AlvoRix.SupplierInvoice

''' <summary>
''' The analysis of an interpreted supplier invoice: QR data, the supplier, the OCR number, the
''' amounts and the dates found in its text.
''' </summary>
Public Class SupplierInvoiceTests
    Inherits SwedishCulture

    Private ReadOnly _service As New SupplierinvoiceService()
    ''' <summary>
    ''' Matches any non-digit character; handed to the service as its digit filter.
    ''' </summary>
    Private Shared ReadOnly DigitsOnly As New Regex("\D")
    ''' <summary>
    ''' Matches anything but digits and the minus sign; handed in for reading amounts and dates.
    ''' </summary>
    Private Shared ReadOnly CleanNumeric As New Regex("[^\d\-]")

    ' The Luhn mod-10 check the program hands in.
    Private Shared Function Luhn10(number As String) As Boolean
        Dim sum = 0
        For i = 0 To number.Length - 1
            ' Digits are taken from the right. Every second one is doubled, and 9 is subtracted
            ' when the double is over 9.
            Dim digit = CInt(CStr(number(number.Length - 1 - i)))
            If i Mod 2 = 1 Then digit = If(digit * 2 > 9, digit * 2 - 9, digit * 2)
            sum += digit
        Next
        ' Worked: 50501055 gives 5+1+0+2+0+1+0+1 = 10, a multiple of 10, so it passes.
        Return sum Mod 10 = 0
    End Function

    ''' <summary>
    ''' A QR payload after a "QR: " prefix, with the amount due and VAT given as negative values.
    ''' </summary>
    Private Const Qr As String = "QR: {""uqr"":1,""tp"":2,""nme"":""Leverantör AB"",""cid"":""556677-8899"",""iref"":""F-77""," &
        """idt"":""20240301"",""ddt"":""20240331"",""due"":""-1250.00"",""vat"":""-250.00"",""pt"":""BG"",""acc"":""5050-1055"",""cur"":""SEK""}"

    <Fact>
    Public Sub Qr_code_gives_the_invoice_fields()
        Dim qrData = _service.QrParser(Of SupplierinvoiceQrData)(Qr)

        ' The fields come out with type K, positive amounts and dashed dates: due -1250.00 becomes
        ' 1250.00, and ddt 20240331 becomes 2024-03-31.
        Assert.Equal("K", qrData.str_type_of_invoice)
        Assert.Equal("1250.00", qrData.dec_total)
        Assert.Equal("250.00", qrData.dec_vat_amount)
        Assert.Equal("2024-03-31", qrData.str_due_date)
        Assert.Equal("2024-03-01", qrData.str_invoice_date)
        Assert.Equal("Leverantör AB", qrData.str_supplier_name)
        Assert.Equal("F-77", qrData.str_invoice_number)

        Dim sqlValues As New Dictionary(Of String, String) From {{"str_account", "old"}}
        ' The QR account overwrites the old str_account value and is also written to
        ' str_auto_account.
        _service.ApplyQrData("str_account", qrData, sqlValues)
        Assert.Equal("5050-1055", sqlValues("str_account"))
        Assert.Equal("5050-1055", sqlValues("str_auto_account"))
    End Sub

    <Fact>
    Public Sub Supplier_confidence_counts_text_hits_and_weighs_qr_hits_more()
        Dim args As New ProposedSupplierInputArgs With {.supplier = New JalraTor.imported_supplier With {
            .str_number = "L20", .str_bgiro = "5050-1055", .str_organisation_number = "556677-8899", .str_telephone = "046-123456"}}
        ' The text has the bankgiro and org number as stored, and the phone number split by
        ' spaces.
        Dim ocr = "Bankgiro 5050-1055" & vbLf & "Org.nr 556677-8899" & vbLf & "Tel 046-12 34 56"

        Dim noQr = New SupplierinvoiceQrData()
        ' Text hits alone give 5. QR data whose account and company id match the supplier raise
        ' the confidence to 35.
        Assert.Equal(5, _service.CalculateSupplierConfidence(ocr, args, noQr).ProposedSupplierConfidence)
        Dim withQr = CType(New SupplierinvoiceQrData().Parse(Qr), SupplierinvoiceQrData)
        Dim proposed = _service.CalculateSupplierConfidence(ocr, args, withQr)
        Assert.Equal(35, proposed.ProposedSupplierConfidence)
        ' The proposal holds the very supplier object passed in.
        Assert.Same(args.supplier, proposed.Supplier)
    End Sub

    <Fact>
    Public Sub Known_values_in_the_text_are_replaced_by_their_field_names()
        Dim domain As New Dictionary(Of String, String) From {{"str_bankgiro", "5050-1055"}, {"str_name", "Bygg AB"}, {"str_city", "Ort"}}

        ' OCR confuses 0 with O and 5 with S.
        Dim text = _service.ApplyDomainData("Till Bygg AB, bankgiro 5O5O-1OS5, Ort", domain)

        ' 5O5O-1OS5 matches the bankgiro once O is read as 0 and S as 5. The city value Ort stays
        ' in the text, as the assertion requires.
        Assert.Equal("Till str_name, bankgiro str_bankgiro, Ort", text)
    End Sub

    <Fact>
    Public Sub Luhn_candidates_are_dash_numbers_that_pass_the_filter()
        ' The filter keeps only numbers that pass Luhn10, under the keys the service gave them.
        Dim filter As Func(Of Dictionary(Of String, String), Dictionary(Of String, String)) =
            Function(numbers) numbers.Where(Function(n) Luhn10(n.Value)).ToDictionary(Function(n) n.Key, Function(n) n.Value)

        Dim candidates = _service.GetLuhn10Candidates(" Bankgiro 5050-1055 Plusgiro 12 34 56-7 ", DigitsOnly, filter)

        ' 50501055 passes. The plusgiro digits 1234567 sum to 31 under Luhn10 and would fail.
        Assert.Equal({"50501055"}, candidates.Values.ToArray())

        Dim failing As Func(Of Dictionary(Of String, String), Dictionary(Of String, String)) =
            Function(n)
                Throw New InvalidOperationException()
            End Function
        ' Any exception from the filter is rethrown as a plain Exception with a fixed message.
        Dim ex = Assert.Throws(Of Exception)(Function() _service.GetLuhn10Candidates(" 5050-1055 ", DigitsOnly, failing))
        Assert.Equal("ERROR luhn 10: filter", ex.Message)
    End Sub

    <Fact>
    Public Sub Ocr_number_prefers_marked_numbers_but_never_the_org_number()
        ' Both 5566778899 and 12345678903 pass Luhn10 (sums 60 and 50), so the org number is ruled
        ' out only because it matches the number passed in. In the next case, 20240016 (sum 20)
        ' and 9000123456 (sum 30) both pass, and the longer one is taken.
        Assert.Equal("12345678903", _service.ExtractOcrNumber(" Org #5566778899 OCR #12345678903 ref 9000123456 ", "5566778899", DigitsOnly, AddressOf Luhn10))
        ' With no marked number the longest valid number is taken.
        Assert.Equal("9000123456", _service.ExtractOcrNumber(" OCR 20240016 och 9000123456 eller 12345678 ", "", DigitsOnly, AddressOf Luhn10))
        ' 12345678 sums to 34 under Luhn10, so the only candidate fails and Nothing is returned.
        Assert.Null(_service.ExtractOcrNumber(" OCR 12345678 ", "", DigitsOnly, AddressOf Luhn10))
    End Sub

    <Fact>
    Public Sub Total_and_vat_amounts_are_read_from_the_text()
        ' The marked amount "1 250 00", with its space-separated groups, is read as 1250.
        Assert.Equal(1250D, _service.ExtractTotal(" Summa #1 250 00 Moms 312,50 ", CleanNumeric))
        ' A marked amount under 25 is not a total; the last plain amount is taken instead.
        Assert.Equal(1562.5D, _service.ExtractTotal(" Avgift #12 00 Moms 312,50 Att betala 1 562,50 kr ", CleanNumeric))

        ' VAT is the amount within 1 of the total times the VAT class.
        Assert.Equal(312.5D, _service.ExtractVatAmmount(0.25, 1250D, " Summa 1 250,00 Moms 312,50 kr ", CleanNumeric))
        ' Worked: 0.25 × 1250 = 312.5. The amount 312,50 lies within 1 and is taken; 300,00 is
        ' 12.5 away, so no VAT is found and 0 is returned.
        Assert.Equal(0D, _service.ExtractVatAmmount(0.25, 1250D, " Summa 1 250,00 Moms 300,00 kr ", CleanNumeric))
    End Sub

    <Fact>
    Public Sub Dates_are_read_once_each_and_not_far_ahead()
        Dim today = Date.Now.Date
        Dim soon = today.AddDays(30)
        ' The text holds today twice in long form, a date 30 days ahead in short form, and one 200
        ' days ahead.
        Dim text = $" Fakturadatum {today:yyyy-MM-dd} Förfaller {soon:yyMMdd} åter {today:yyyy-MM-dd} leverans {today.AddDays(200):yyMMdd} "
        ' Inserts dashes into an eight-digit date: 20240301 becomes 2024-03-01.
        Dim addDateDashes As Func(Of Object, Object) = Function(d) Mid(d, 1, 4) & "-" & Mid(d, 5, 2) & "-" & Mid(d, 7)

        Dim found = _service.ExtractDates(text, CleanNumeric, addDateDashes)

        ' The short yyMMdd date comes back in eight-digit form, the repeated date appears once,
        ' and the date 200 days ahead is dropped.
        Assert.Equal({today.ToString("yyyyMMdd"), soon.ToString("yyyyMMdd")}, found.Cast(Of String).ToArray())
    End Sub

    <Fact>
    Public Sub Ner_model_counts_each_gram_row_once_over_repeated_updates()
        ' Runs against the database at Dsn; deleting first keeps reruns from stacking rows for
        ' this supplier.
        Execute("delete from supplierinvoice_gram where str_supplier_number = 'NER38'")
        Execute("insert into supplierinvoice_gram (int_supplierinvoice, str_supplier_number, str_field, str_ngram, int_n, int_step) values (3801, 'NER38', 'dec_total', 'ATT}BETALA}dec_total', 3, 1)")
        ' The model is built for the single invoice 3801 inserted above.
        Dim model As New NER.Model(New Dictionary(Of Integer, String) From {{3801, ""}}.Keys, True, False, False, Dsn, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)

        model.Update("NER38")
        ' Updating twice must not count the gram row twice.
        model.Update("NER38")

        ' The index key joins str_field, int_n and int_step of the inserted row as dec_total-3-1,
        ' and BETALA is counted once in it.
        Assert.Equal(1, model.indexBySupplier("NER38")("dec_total-3-1").Single(Function(p) p.Key = "BETALA").Value)
    End Sub

    <Fact>
    Public Sub Ner_tagging_failure_is_logged()
        ' Clears grams left by earlier runs for this supplier number.
        Execute("delete from supplierinvoice_gram where str_supplier_number = 'NER40'")
        Dim logged As New List(Of String)
        Dim data As New NER.Data(False, Dsn, Nothing, Nothing, Sub(line) logged.Add(line))
        Dim target = {"str_supplier_number", "str_supplier_name", "str_customer_number", "str_invoice_number", "str_organisation_number", "str_profit_centre",
            "int_constructionvat", "dec_total", "dec_vat_amount", "str_invoice_date", "str_due_date"}.ToDictionary(Function(k) k, Function(k) "")
        target("str_supplier_number") = "NER40"
        ' The type of invoice is set to Nothing, while the other target fields are empty strings.
        target("str_type_of_invoice") = Nothing
        data.texts.Add(4001, "Faktura 1234")
        data.targets.Add(4001, target)

        ' The failure is expected in the log line passed to Data, not as an exception from
        ' ProcessOCRData.
        data.ProcessOCRData("NER40")

        Assert.Contains(logged, Function(line) line.StartsWith("Error TagOCR"))
    End Sub

End Class
