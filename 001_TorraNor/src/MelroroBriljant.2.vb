' Exports one sync entry as a semicolon-separated text file in an export folder. The record layout
' depends on the entry's int_objecttype: 1 is a project (as an order or a project record), 2 is an
' invoice with article and text rows, 3 is a supplier invoice with account rows, and 4 is a
' supplier. Settings come from the str_parameter columns of rs1, and entry data is read from the
' markup in rs2("str_data") through nodeContent. Each branch writes a .temp file named after the
' entry id and a new GUID, then renames it to .txt once the content is written. Afterwards the
' external_sync row gets the completion time, the file text and a readback flag. On failure it
' gets the error instead, and invoice and supplier-invoice failures are also copied to the linked
' preinvoice or supplierinvoice row.
Imports System.IO
Imports System.Globalization
Imports System.Web
Imports System.Text.RegularExpressions

Partial Module MelroroBriljant
    ''' <summary>
    ''' Takes no parameters and returns nothing. It works entirely on shared state (rs1, rs2, id,
    ''' conn3, conn4, query, sync_debug, syncStatus). Its results are the file written to disk, the
    ''' update of the external_sync row and the syncStatus flag set at the very end.
    ''' </summary>
    Public Sub processEntryBriljant()
        ' Export folder from parameter5. Temp files are built with a literal backslash while PDFs
        ' use Path.Combine, but both land in this same folder, so the .txt files and their PDFs
        ' sit side by side.
        Dim exportpath As Object = rs1("str_parameter5")
        Dim prosjektStart As Object
        ' An empty parameter9 gives 0, which turns off the comma insertion into project numbers in
        ' every branch. A non-numeric value throws here, before the Try, so that exception goes
        ' straight to the caller: no error is written to external_sync and syncStatus is not set.
        If rs1("str_parameter9") = "" Then
            prosjektStart = 0
        Else
            prosjektStart = Integer.Parse(rs1("str_parameter9"))
        End If
        log("Enter processEntryBriljant")

        ' Collects the exact text written to the file. It is stored as str_debugdata on success
        ' and on failure alike, so a failed entry still shows whatever text had been assembled
        ' before the exception.
        Dim myString As String = ""

        Try
            ' Stored as int_readback. It becomes 1 only when a file was written and
            ' rs2("int_task") is 0; in every other case it stays 0.
            Dim fileCreated As Integer = 0

            Dim o As Object
            o = rs2("int_objecttype")

            ' Object type 0 leaves at once. Types 1 to 4 each build one file. Any other value
            ' matches no Case, so only the completion update runs, with empty debug text and
            ' readback 0.
            Select Case o
                Case 0
                    ' Return exits the whole Sub. The external_sync update and the syncStatus
                    ' assignment at the end are both skipped for type 0 entries.
                    Return
                Case 1
                    Try
                        Dim x As Object = rs2("str_data")
                        Dim xmlDoc As XDocument = XDocument.Parse(String.Format("<syncdata>{0}</syncdata>", x))
                    Catch error0 As Exception
                    End Try

                    ' The default layout is the project record (file type 9). A parameter10 of "1"
                    ' switches to the order-record layout (file type 5) instead.
                    Dim procStorageOption As ProjectStorageOption
                    procStorageOption = ProjectStorageOption.DtTableTpr
                    If rs1("str_parameter10") = "1" Then
                        procStorageOption = ProjectStorageOption.DfTableFog
                    End If

                    log("externalSyncObjecttypeProject")
                    ' Entries whose data has no int_company value write no file. They only add a
                    ' note to the debug text, and the completion update still runs.
                    If nodeContent(rs2("str_data"), "int_company", "") <> "" Then
                        If procStorageOption = ProjectStorageOption.DfTableFog Then
                            'ordrar
                            Dim fileName As String = String.Format("project-{0}-{1}.temp", nodeContent(rs2("str_data"), "id", "xxx"), Guid.NewGuid.ToString())
                            ' The .temp name holds the entry id ("xxx" when the id node is empty)
                            ' and a fresh GUID, so two exports of the same entry never share a
                            ' file name.
                            Dim tempFileName As Object = exportpath & "\" & fileName
                            ' OpenTextFileWriter with append True creates the file if it is
                            ' missing. The GUID name makes it new each time, so nothing is
                            ' appended to old content.
                            Using fil As StreamWriter = My.Computer.FileSystem.OpenTextFileWriter(tempFileName, True)

                            'Grunddata för orderrader.
                            Dim headOrderRad As Array = Split("First;Projektnr;Benämning;Beskrivning;GruppAvd;Kund;Projekttyp;Kategori;Priskod;Momskod;Påläggsmall;Fakturamall;Avslutat;Notering;Statistik1;Statistik2;Statistik3;Statistik4;Statistik5;Statistik6;Notering2;Frittalfa1;Frittalfa2;Frittalfa3;Frittalfa4;Frittalfa5;Frittalfa6;Frittalfa7;Frittalfa8;Frittalfa9;Frittalfa10;Erreferens;Vårreferens;Övertidsmall;Frittbelopp1;Frittbelopp2;Frittbelopp3;Avtal", ";")
                            Dim tempArr = Split("Ordernummer:Projektnr;Kundnummer:Kundnr;", ";")

                            'grunddata för order.
                            Dim headOrder As Array = Split("First;Posttyp;Ordernummer;Fakturanummer;OrderFakturadatum;Kundnummer;Kundnamn;Kundadress1;Kundadress2;Kundadress3;Kundreferens;BetalningsvillkorKod;BetalningsvillkorText;Förfallodatum;EgenReferens;FrittFält;Leveransadress1;Leveransadress2;Leveransadress3;Referens3;Referens4;Telefonnr;Rabattbrev;Limit;Land;Filial;Distrikt;Representant;LeveransDatum;Startmånad;Periodlängd;Orderkategori;VAT-nr;Valutakod;Valutafaktor;Köpkurs;Språkkod;Kundadress4;Leveransadress4;Prislista;Rabatt1;Rabatt2;Momskod;Konto1;Konto2;Underkonto;Avdelningsnr;Produktnr;Projektnr;Period;Frittfält2;Frittfält3;Frittfält4;Frittfält5;Frittfält6;Avslutsdatum;Påläggsmall;Övertidsmall;e-mailadress;Frittbelopp1;Frittbelopp2;Frittbelopp3;Lagerplats", ";")
                            'grunddata för text
                            Dim headText As Array = Split("First;Text", ";")
                            'grunddata för artikelrad
                            Dim headArtikel As Array = Split("First;Posttyp;Artikelnummer;ArtikelbenämningFriText;Kvantitet;A-pris;RabattiProcent;Inköpspris;FrittFält;BeställtAntal;Enhet;Prislista;Bruttobelopp;Varugrupp;Rabatt2;Nettopris;BeloppRad;Momskod;MomsbeloppRad;NettobeloppRad;VarukostnadRad;Konto1;Konto2;Underkonto;Avdelningsnr;Produktnr;Projektnr;Period;FrittBelopp1;FrittBelopp2;FrittBelopp3;FrittFält2;FrittFält3;FrittFält4;FrittFält5;FrittFält6", ";")
                            'grunddata för kontoraddering
                            Dim headKonto As Array = Split("First;Posttyp;Radalternativ;Artikelnummer;ArtikelbenämningFriText;BeställtAntal;LevereratAntal;Enhet;Prislista;Bruttopris;Bruttobelopp;Varugrupp;Rabatt1;Rabatt2;Nettopris;BeloppRad;Momskod;Momsbelopp;Nettobelopp;Inköpspris;Varukostnad;Konto1;Konto2;UnderkontoInvnr;Avdelningsnummer;Produktnummer;Projektnummer;Period;FrittBelopp1;FrittBelopp2;FrittBelopp3;FrittFält1;FrittFält2;FrittFält3;FrittFält4;FrittFält5;FrittFält6", ";")

                            ' head has 63 names with "First" at index 0. The row loop below emits
                            ' positions 1 to 62, so the data line holds the two fixed prefix
                            ' fields plus 62 fields.
                            Dim head As Array = Split("First;Posttyp;Ordernummer;Fakturanummer;OrderFakturadatum;Kundnummer;Kundnamn;Kundadress1;Kundadress2;Kundadress3;Kundreferens;Betalningsvillkorkod;Betalningsvillkortext;Förfallodatum;Egenreferens;Frittfält;Leveransadress1;Leveransadress2;Leveransadress3;Referens3;Referens4;Telefonnr.;Rabattbrev;Limit;Land;Filial;Distrikt;Representant;Leveransatum;Startmånad;Periodlängd;Orderkategori;VAT-nr;Valutakod;Valutafaktor;Köpkurs;Språkkod;Kundadress4;Leveransadress4;Prislista;Rabatt1;Rabatt2;Momskod;Konto1;Konto2;Underkonto;Avdelningsnr;Produktnr;Projektnr;Period;Frittfält2;Frittfält3;Frittfält4;Frittfält5;Frittfält6;Avslutsdatum;Påläggsmall;Övertidsmall;e-mailadress;Frittbelopp1;Frittbelopp2;Frittbelopp3;Lagerplats", ";")

                            Dim dataList As New List(Of String)

                            ' The header line is these values joined with an empty separator, in
                            ' the order they were added: "5", ";", ",", "W", three single spaces,
                            ' then the client number. For client 123 that gives "5;,W   123".
                            Dim dict As New Dictionary(Of String, String)
                            dict.Add("filetyp", "5")
                            dict.Add("fieldseparator", ";")
                            dict.Add("decseparator", ",")
                            dict.Add("os", "W")
                            dict.Add("empty1", " ")
                            dict.Add("empty2", " ")
                            dict.Add("empty3", " ")
                            dict.Add("clientnumber", rs1("str_parameter6"))

                            ' The three project parts are combined by getProjectString and passed
                            ' through toSQLint. A result longer than 8 characters throws, and the
                            ' outer Catch records that as the entry's error.
                            Dim projectstring As String = toSQLint(getProjectString(nodeContent(rs2("str_data"), "int_project0", ""), nodeContent(rs2("str_data"), "int_project1", ""), nodeContent(rs2("str_data"), "int_project2", "")))
                            If projectstring.Length > 8 Then
                                Throw New Exception("Too long project number, max number of digits is 8")
                            End If

                            ' Inserts a comma after the first prosjektStart characters, for
                            ' numbers longer than 4. Example: prosjektStart 3 and "1234567" give
                            ' "123,4567". A prosjektStart larger than the string length makes
                            ' Substring throw, and that failure is recorded as the entry's error.
                            If projectstring.Length > 4 And prosjektStart <> 0 Then
                                projectstring = projectstring.Substring(0, prosjektStart) & "," & projectstring.Substring(prosjektStart)
                            End If

                            ' HTML entities are decoded by fromHTML before the cut to 40
                            ' characters, so the limit counts decoded characters. The Nothing
                            ' check only guards the Length call.
                            Dim workingsite = fromHTML(nodeContent(rs2("str_data"), "str_workingsite", ""))
                            If Not workingsite Is Nothing Then
                                If workingsite.Length > 40 Then
                                    workingsite = workingsite.Substring(0, 40)
                                End If
                            End If
                            ' description and mina below both come from str_assigner. They are cut
                            ' to different lengths: 255 here, 30 for mina.
                            Dim description = fromHTML(nodeContent(rs2("str_data"), "str_assigner", ""))
                            If Not description Is Nothing Then
                                If description.Length > 255 Then
                                    description = description.Substring(0, 255)
                                End If
                            End If
                            ' kategori comes from str_manager and is cut to 30 characters.
                            Dim kategori = fromHTML(nodeContent(rs2("str_data"), "str_manager", ""))
                            If Not kategori Is Nothing Then
                                If kategori.Length > 30 Then
                                    kategori = kategori.Substring(0, 30)
                                End If
                            End If
                            Dim mina As String = fromHTML(nodeContent(rs2("str_data"), "str_assigner", ""))
                            If Not mina Is Nothing Then
                                If mina.Length > 30 Then
                                    mina = mina.Substring(0, 30)
                                End If
                            End If

                            ' Passed through unchanged, without trimming or HTML decoding. Only
                            ' the final HtmlDecode in the row loop touches it.
                            Dim avdelningsnummer As Object = nodeContent(rs2("str_data"), "int_custom1", "")
                            Dim projekttyp As String = "1"

                            ' The Integer from IndexOf becomes the String key of this one-entry
                            ' dictionary. Joining its values yields just the workingsite text, so
                            ' the file gets a bare line holding that text.
                            Dim dictWorkingsite As New Dictionary(Of String, String)
                            dictWorkingsite.Add(Array.IndexOf(headArtikel, "FrittFält"), workingsite)
                            Dim dictDescription As New Dictionary(Of String, String)
                            dictDescription.Add(Array.IndexOf(headArtikel, "FrittFält"), description)

                            ' File order in this layout: header line, workingsite line,
                            ' description line, then the order row added after the loop.
                            dataList.Add(Join(dict.Values.ToArray, ""))
                            dataList.Add(Join(dictWorkingsite.Values.ToArray, ""))
                            dataList.Add(Join(dictDescription.Values.ToArray, ""))

                            ' Keys here are raw column positions, not names looked up in head.
                            ' Each key k becomes field k+2 of the line, because "99" and "Order"
                            ' come first; key 3, for example, is the fifth field. A key outside 1
                            ' to 62 never reaches the file.
                            Dim dict2Art As New Dictionary(Of Integer, String)
                            dict2Art.Add(3, projectstring)
                            dict2Art.Add(4, nodeContent(rs2("str_data"), "str_no", ""))
                            dict2Art.Add(28, projekttyp)
                            dict2Art.Add(12, kategori)
                            dict2Art.Add(61, avdelningsnummer)
                            dict2Art.Add(13, mina)
                            dict2Art.Add(45, nodeContent(rs2("str_data"), "int_price", ""))
                            dict2Art.Add(95, rs2("id"))

                            Dim dict2ArtList As New List(Of String)
                            dict2ArtList.Add("99")
                            dict2ArtList.Add("Order")

                            ' Every position from 1 to the last index of head gets a field.
                            ' Missing keys become empty strings, and present values are
                            ' HTML-decoded, so entities left in the data come out as plain
                            ' characters.
                            For i = 1 To head.Length - 1
                                If dict2Art.ContainsKey(i) Then
                                    dict2ArtList.Add(System.Web.HttpUtility.HtmlDecode(dict2Art(i)))
                                Else
                                    dict2ArtList.Add("")
                                End If
                            Next

                            dataList.Add(Join(dict2ArtList.ToArray, ";"))

                            ' Lines are joined with vbNewLine, so the file has no trailing line
                            ' break. fil.Close flushes the text before the rename below.
                            fil.Write(Join(dataList.ToArray, vbNewLine))
                            fil.Close()

                            ' Renames project-<id>-<guid>.temp to the same name ending in .txt, so
                            ' the file only takes its final name after all text is written. The
                            ' GUID keeps the target name unique.
                            File.Move(tempFileName, Path.Combine(Path.GetDirectoryName(tempFileName), Path.GetFileNameWithoutExtension(tempFileName) & ".txt"))
                            ' For any other int_task value the file is still written, but readback
                            ' stays 0.
                            If rs2("int_task") = 0 Then
                                fileCreated = 1
                            End If
                            ' The debug text gets the file content without the separator lines
                            ' that a later entry might add.
                            myString = myString & Join(dataList.ToArray, vbNewLine)
                            End Using
                        ElseIf procStorageOption = ProjectStorageOption.DtTableTpr Then

                            'ordrar
                            Dim headerProject As Array = Split("First;Projektnr;Benämning;Beskrivning;GruppAvd;Kund;Projekttyp;Kategori;Priskod;Momskod;Påläggsmall;Fakturamall;Avslutat;Notering;Statistik1;Statistik2;Statistik3;Statistik4;Statistik5;Statistik6;Notering2;Frittalfa1;Frittalfa2;Frittalfa3;Frittalfa4;Frittalfa5;Frittalfa6;Frittalfa7;Frittalfa8;Frittalfa9;Frittalfa10;Erreferens;Vårreferens;Övertidsmall;Frittbelopp1;Frittbelopp2;Frittbelopp3;Avtal", ";")

                            ' Names the column that receives rs2("id"). It is looked up by name
                            ' like the other project columns.
                            Dim alfa10 = "Frittalfa10"

                            ' This branch names the file .temp and renames it to .txt once it
                            ' is written.
                            Dim fileName As String = String.Format("project-{0}-{1}.temp", nodeContent(rs2("str_data"), "id", "xxx"), Guid.NewGuid.ToString())
                            Dim tempFileName As Object = exportpath & "\" & fileName
                            ' Same temp-then-rename scheme as the order layout, with file type 9
                            ' in the header line.
                            Using fil As StreamWriter = My.Computer.FileSystem.OpenTextFileWriter(tempFileName, True)

                            Dim dataList As New List(Of String)

                            Dim dict As New Dictionary(Of String, String)
                            ' Header line for the project layout: "9;,W", three spaces and the
                            ' client number. Unlike the order layout, no workingsite or
                            ' description lines follow; those values go into the Benämning and
                            ' Beskrivning columns.
                            dict.Add("filetyp", "9")
                            dict.Add("fieldseparator", ";")
                            dict.Add("decseparator", ",")
                            dict.Add("os", "W")
                            dict.Add("empty1", " ")
                            dict.Add("empty2", " ")
                            dict.Add("empty3", " ")
                            dict.Add("clientnumber", rs1("str_parameter6"))

                            dataList.Add(Join(dict.Values.ToArray, ""))

                            ' Same 8-character limit and comma insertion as the order layout,
                            ' applied to the same three project parts.
                            Dim projectstring As String = toSQLint(getProjectString(nodeContent(rs2("str_data"), "int_project0", ""), nodeContent(rs2("str_data"), "int_project1", ""), nodeContent(rs2("str_data"), "int_project2", "")))
                            If projectstring.Length > 8 Then
                                Throw New Exception("To large project number, max number of digits is 8")
                            End If

                            If projectstring.Length > 4 And prosjektStart <> 0 Then
                                projectstring = projectstring.Substring(0, prosjektStart) & "," & projectstring.Substring(prosjektStart)
                            End If

                            Dim workingsite = fromHTML(nodeContent(rs2("str_data"), "str_workingsite", ""))
                            If Not workingsite Is Nothing Then
                                If workingsite.Length > 40 Then
                                    workingsite = workingsite.Substring(0, 40)
                                End If
                            End If
                            Dim description = fromHTML(nodeContent(rs2("str_data"), "str_assigner", ""))
                            If Not description Is Nothing Then
                                If description.Length > 255 Then
                                    description = description.Substring(0, 255)
                                End If
                            End If
                            Dim kategori = fromHTML(nodeContent(rs2("str_data"), "str_manager", ""))
                            If Not kategori Is Nothing Then
                                If kategori.Length > 30 Then
                                    kategori = kategori.Substring(0, 30)
                                End If
                            End If
                            Dim mina As String = fromHTML(nodeContent(rs2("str_data"), "str_assigner", ""))
                            If Not mina Is Nothing Then
                                If mina.Length > 30 Then
                                    mina = mina.Substring(0, 30)
                                End If
                            End If

                            Dim avdelningsnummer As Object = nodeContent(rs2("str_data"), "int_custom1", "")
                            Dim projekttyp As String = "1"

                            ' Keys are found by column name in headerProject, so the order of the
                            ' Add calls does not matter. Adding two values under the same name
                            ' would throw a duplicate-key error.
                            Dim dict2Prj As New Dictionary(Of Integer, String)
                            dict2Prj.Add(Array.IndexOf(headerProject, "Projektnr"), projectstring)
                            dict2Prj.Add(Array.IndexOf(headerProject, "Kund"), nodeContent(rs2("str_data"), "str_no", ""))
                            dict2Prj.Add(Array.IndexOf(headerProject, "Projekttyp"), projekttyp)
                            dict2Prj.Add(Array.IndexOf(headerProject, "Benämning"), workingsite)
                            dict2Prj.Add(Array.IndexOf(headerProject, "Beskrivning"), description)
                            dict2Prj.Add(Array.IndexOf(headerProject, "Notering2"), kategori)
                            dict2Prj.Add(Array.IndexOf(headerProject, "GruppAvd"), avdelningsnummer)
                            dict2Prj.Add(Array.IndexOf(headerProject, "Vårreferens"), mina)
                            dict2Prj.Add(Array.IndexOf(headerProject, "Frittbelopp1"), nodeContent(rs2("str_data"), "int_price", ""))
                            dict2Prj.Add(Array.IndexOf(headerProject, alfa10), rs2("id"))

                            ' headerProject has 38 names. The loop emits positions 1 to 37 after
                            ' "99" and "Projekt", so Projektnr, at index 1, is the third field of
                            ' the line.
                            Dim dict2PrjList As New List(Of String)
                            dict2PrjList.Add("99")
                            dict2PrjList.Add("Projekt")

                            For i = 1 To headerProject.Length - 1
                                If dict2Prj.ContainsKey(i) Then
                                    dict2PrjList.Add(System.Web.HttpUtility.HtmlDecode(dict2Prj(i)))
                                Else
                                    dict2PrjList.Add("")
                                End If
                            Next

                            dataList.Add(Join(dict2PrjList.ToArray, ";"))

                            fil.Write(Join(dataList.ToArray, vbNewLine))
                            fil.Close()

                            File.Move(tempFileName, Path.Combine(Path.GetDirectoryName(tempFileName), Path.GetFileNameWithoutExtension(tempFileName) & ".txt"))
                            If rs2("int_task") = 0 Then
                                fileCreated = 1
                            End If
                            myString = myString & Join(dataList.ToArray, vbNewLine)
                            End Using
                        End If
                    Else
                        ' Status-only updates without a company produce no file, only this note in
                        ' the debug text.
                        myString = myString & "Ignorerar statusupdatering"
                    End If
                Case 2 'Fakturabuntar om man vill.
                    ' Invoice export: one order line, then one line per row in the data, optional
                    ' PDF lines for linked supplier invoices, and an optional trailing account
                    ' line.
                    log("externalSyncObjecttypeInvoice")
                    Try
                        Dim x As Object = rs2("str_data")
                        Dim xmlDoc As XDocument = XDocument.Parse(String.Format("<syncdata>{0}</syncdata>", x))
                        Dim dummy = xmlDoc...<int_workorder>.Value
                    Catch error0 As Exception
                    End Try

                    ' parameter12 adds each row's workorder as Produktnr and turns on the account
                    ' lines. parameter13 writes the entry's profit centre into Avdelningsnr.
                    Dim usePrcId As Boolean = False
                    Dim useWknoInsteadOfMindocno As Boolean = False
                    Dim rowIdent As String = "Frittfält5"

                    If rs1("str_parameter12") = "1" Then
                        usePrcId = True
                    End If

                    If rs1("str_parameter13") = "1" Then
                        useWknoInsteadOfMindocno = True
                    End If

                    ' parameter14 can name another order column to carry "(id:<id>)". A name that
                    ' is not in head gives index -1, which the 1 to 62 loop never emits.
                    If Trim(rs1("str_parameter14")) <> "" Then
                        rowIdent = rs1("str_parameter14")
                    End If

                    'grunddata innan alla buntar.
                    Dim fileName As String = String.Format("invoice-{0}-{1}.temp", nodeContent(rs2("str_data"), "id", "xxx"), Guid.NewGuid.ToString())

                    ' The .temp file is opened here and only renamed to .txt after every part of
                    ' the invoice has been added.
                    Dim tempFileName As Object = exportpath & "\" & fileName
                    Using fil As StreamWriter = My.Computer.FileSystem.OpenTextFileWriter(tempFileName, True)

                    Dim dataList As New List(Of String) 'innehåller datarader


                    'Hämta fältdata från GT
                    Dim xnode = rs2("str_data")

                    Dim ordernummer = nodeContent(xnode, "str_no", "")

                    ' Invoice header line: "6;,W N " followed by the client number from
                    ' parameter6.
                    Dim temp = "6;,W N " & rs1("str_parameter6")
                    dataList.Add(temp)

                    'Hämta kunddata
                    Dim sqlstr As String = "select isnull(str_vatno, '') as str_vatno, isnull(str_paycond, '') as str_paycond, isnull(str_corporateno, '') as str_corporateno" & " from imported_customer where str_no = @str_no"
                    ' Looks up VAT number and payment terms in imported_customer, using the
                    ' HTML-decoded customer number. The query runs on conn4, separate from the
                    ' conn3 used for the status updates.
                    Dim cmd = New SqlClient.SqlCommand(sqlstr, conn4)
                    cmd.Parameters.AddWithValue("@str_no", fromHTML(nodeContent(xnode, "str_no", "")))
                    Dim rs = cmd.ExecuteReader
                    Dim str_vatno As String = ""
                    Dim str_paycond As String = ""

                    ' When several customers match, the last row read wins. When none match, both
                    ' values stay empty.
                    While rs.Read
                        str_vatno = rs("str_vatno")
                        str_paycond = rs("str_paycond")
                        Dim str_corporateno As String = rs("str_corporateno")
                    End While
                    rs.Close()

                    'Betalningsvillkor
                    Dim paycond = 30

                    Dim value As Integer
                    ' Payment days default to 30. Only a value that parses as a whole number
                    ' replaces them: "10" gives 10, while "" or "net" keeps 30.
                    If str_paycond <> "" And Int32.TryParse(str_paycond, value) Then
                        paycond = value
                    End If

                    'Datumvariabler
                    Dim invoiceDate As Date

                    ' The first 10 characters of time_date are parsed with the invariant culture.
                    ' When time_date is empty, time_created is used instead, so the invoice date
                    ' never depends on the server's locale.
                    If nodeContent(rs2("str_data"), "time_date", "") <> "" Then
                        invoiceDate = Date.Parse(Left(nodeContent(rs2("str_data"), "time_date", vbNullChar), 10), CultureInfo.InvariantCulture)
                    Else
                        invoiceDate = Date.Parse(Left(rs2("time_created"), 10), CultureInfo.InvariantCulture)
                    End If

                    ' Due date is the invoice date plus the payment days. For example, 30 days
                    ' after day 15 of a 31-day month lands on day 14 of the next month.
                    Dim dueDate As Date = invoiceDate.AddDays(paycond)
                    Dim DueDateStr As String = ""
                    Dim DueMonthStr As String = ""

                    ' Pads day and month to two digits by hand: day 5 becomes "05", while day 15
                    ' stays "15".
                    If dueDate.Day < 10 Then
                        DueDateStr = "0" + dueDate.Day.ToString()
                    Else
                        DueDateStr = dueDate.Day.ToString()
                    End If

                    If dueDate.Month < 10 Then
                        DueMonthStr = "0" + dueDate.Month.ToString()
                    Else
                        DueMonthStr = dueDate.Month.ToString()
                    End If

                    ' Year followed by the padded month and day, 8 characters for a four-digit
                    ' year. Right(…, 6) below drops the century, giving the same yyMMdd form as
                    ' the invoice date.
                    Dim DueDate2 = dueDate.Year & DueMonthStr & DueDateStr

                    'Projektsträng
                    Dim project As String = nodeContent(xnode, "str_project", "")
                    ' Here the project comes directly from str_project, not from the three project
                    ' parts. It gets the same 8-character limit and comma insertion.
                    If project.Length > 8 Then
                        Throw New Exception("To large project number, max number of digits is 8")
                    End If
                    If project.Length > 4 And prosjektStart <> 0 Then
                        project = project.Substring(0, prosjektStart) & "," & project.Substring(prosjektStart)
                    End If

                    ' Same 63-name order layout as the project export. Position 1, Posttyp, is the
                    ' first field of the line, because no prefix is added here.
                    Dim head As Array = Split("First;Posttyp;Ordernummer;Fakturanummer;OrderFakturadatum;Kundnummer;Kundnamn;Kundadress1;Kundadress2;Kundadress3;Kundreferens;Betalningsvillkorkod;Betalningsvillkortext;Förfallodatum;Egenreferens;Frittfält;Leveransadress1;Leveransadress2;Leveransadress3;Referens3;Referens4;Telefonnr.;Rabattbrev;Limit;Land;Filial;Distrikt;Representant;Leveransatum;Startmånad;Periodlängd;Orderkategori;VAT-nr;Valutakod;Valutafaktor;Köpkurs;Språkkod;Kundadress4;Leveransadress4;Prislista;Rabatt1;Rabatt2;Momskod;Konto1;Konto2;Underkonto;Avdelningsnr;Produktnr;Projektnr;Period;Frittfält2;Frittfält3;Frittfält4;Frittfält5;Frittfält6;Avslutsdatum;Påläggsmall;Övertidsmall;e-mailadress;Frittbelopp1;Frittbelopp2;Frittbelopp3;Lagerplats", ";")

                    'data för ordernivån
                    Dim dict2Ord = New Dictionary(Of Integer, String)
                    ' Posttyp "0" marks the order line. The account-line insertion below looks for
                    ' lines starting with "2", so the order line is never used as an anchor.
                    dict2Ord.Add(Array.IndexOf(head, "Posttyp"), "0")
                    dict2Ord.Add(Array.IndexOf(head, "Kundnamn"), nodeContent(xnode, "str_assigner", ""))
                    dict2Ord.Add(Array.IndexOf(head, "Leveransadress1"), nodeContent(xnode, "str_invoice_address1", ""))
                    dict2Ord.Add(Array.IndexOf(head, "Leveransadress2"), nodeContent(xnode, "str_invoice_address2", ""))
                    dict2Ord.Add(Array.IndexOf(head, "Leveransadress3"), nodeContent(xnode, "str_invoice_city", ""))
                    dict2Ord.Add(Array.IndexOf(head, "Kundreferens"), nodeContent(xnode, "str_invoice_name", ""))
                    dict2Ord.Add(Array.IndexOf(head, "Egenreferens"), fromHTML(nodeContent(xnode, "str_manager", "")))
                    dict2Ord.Add(Array.IndexOf(head, "Kundnummer"), nodeContent(xnode, "str_no", ""))
                    dict2Ord.Add(Array.IndexOf(head, "Projektnr"), project)
                    ' Invoice date as yyMMdd, which matches the 6-character due date set a few
                    ' lines below.
                    dict2Ord.Add(Array.IndexOf(head, "OrderFakturadatum"), invoiceDate.ToString("yyMMdd"))
                    dict2Ord.Add(Array.IndexOf(head, "Kundadress3"), nodeContent(xnode, "str_invoice_postcode", "") & " " & nodeContent(xnode, "str_invoice_city", ""))
                    dict2Ord.Add(Array.IndexOf(head, "Betalningsvillkorkod"), CStr(paycond))
                    dict2Ord.Add(Array.IndexOf(head, "Förfallodatum"), Right(DueDate2, 6))
                    dict2Ord.Add(Array.IndexOf(head, "VAT-nr"), str_vatno)
                    dict2Ord.Add(Array.IndexOf(head, "Frittfält6"), nodeContent(xnode, "str_invoicemarking", ""))
                    ' If rowIdent names a column already filled above, such as Frittfält6, this
                    ' Add throws a duplicate-key error and the entry is recorded as failed.
                    dict2Ord.Add(Array.IndexOf(head, rowIdent), String.Format("(id:{0})", CStr(rs2("id"))))

                    ' An int_buildservice of "1" gives Momskod 0; any other value, including a
                    ' missing node, gives 1.
                    If nodeContent(xnode, "int_buildservice", "") = "1" Then
                        dict2Ord.Add(Array.IndexOf(head, "Momskod"), "0")
                    Else
                        dict2Ord.Add(Array.IndexOf(head, "Momskod"), "1")
                    End If

                    'Sortera och lägg till data i dict2
                    Dim keys As Array
                    Dim dict2Listan As List(Of String)
                    keys = dict2Ord.Keys.ToArray
                    Array.Sort(keys)

                    dict2Listan = New List(Of String)
                    ' Fixed range 1 to 62, matching the 63 names in head, so the order line always
                    ' has 62 fields.
                    For i = 1 To 62
                        If dict2Ord.ContainsKey(i) Then
                            dict2Listan.Add(System.Web.HttpUtility.HtmlDecode(dict2Ord(i)))
                        Else
                            dict2Listan.Add("")
                        End If
                    Next

                    ' The entry-level profit centre. It is written into every article row's
                    ' Avdelningsnr when parameter13 is "1".
                    Dim wono As Object = nodeContent(xnode, "str_profitcentre", "")

                    dataList.Add(Join(dict2Listan.ToArray, ";"))

                    'data för radnivån
                    Dim fileRows As New List(Of Dictionary(Of String, String))
                    ' The row count is the number of "<row>" occurrences in the data. Rows are
                    ' then read as row[0], row[1] and so on, so i must stay zero-based.
                    Dim occurance As Object = occurrences(xnode, "<row>")

                    'Textfiler
                    head = Split("First;Posttyp;Artikelnummer;ArtikelbenämningFritext;Kvantitet;A-pris;Rabatt;Inköpspris;Frittfält;Beställtantal;Enhet;Prislista;Bruttobelopp;Varugrupp;Rabatt;Nettopris;Belopprad;Momskod;Momsbelopprad;Nettobelopprad;Varukostnadrad;Konto1;Konto2;Underkonto;Avdelningsnr;Produktnr;Projektnr;Period;Frittbelopp1;Frittbelopp2;Frittbe;opp3;Frittfält2;Frittfält3;Frittfält4;Frittfält5;Frittfält6", ";")

                    'Kontobestallning
                    Dim headK = Split("First;Posttyp;Radalternativ;Artikelnummer;ArtikelbenämningFritext;Beställtantal;Levereratantal;Enhet;Prislista;Bruttopris;Bruttobelopp;Varugrupp;Rabatt1;Rabatt2;Nettopris;Belopprad;Momskod;Momsbelopp;Nettobelopp;Inköpspris;Varukostnad;Konto1;Konto2;UnderkontoInvnr;Avdelningsnummer;Produktnummer;Projektnummer;Period;Frittbelopp1;Frittbelopp2;Frittbelopp3;Frittfält1;Frittfält2;Frittfält3;Frittfält4;Frittfält5;Frittfält6", ";")

                    'Kontoorder
                    Dim dict2head = New Dictionary(Of Integer, String)

                    ' Fills positions 1 to 36 of the 37-name account layout with empty strings, so
                    ' the account line always has 36 fields.
                    For i = 1 To headK.Count - 1
                        dict2head.Add(i, "")
                    Next

                    ' Only Posttyp "9" and Radalternativ "5" are set. The line reads "9;5"
                    ' followed by 34 empty fields, and it is the same for every insertion.
                    dict2head(Array.IndexOf(headK, "Posttyp")) = "9"
                    dict2head(Array.IndexOf(headK, "Radalternativ")) = "5"

                    keys = dict2head.Keys.ToArray
                    Array.Sort(keys)

                    Dim str_headerList As List(Of String)

                    str_headerList = New List(Of String)
                    ' keys were sorted just above, so the last element is the largest position,
                    ' 36.
                    For i = 1 To keys(keys.Length - 1)
                        If dict2head.ContainsKey(i) Then
                            str_headerList.Add(dict2head(i))
                        Else
                            str_headerList.Add("")
                        End If
                    Next

                    Dim ordersom6 As Boolean = False
                    ' Holds the workorder of the most recent row that started a new group. An
                    ' empty string means no group has started yet.
                    Dim ordest1 As String = ""

                    For i = 0 To occurance - 1
                        'data för alla rader/artiklar
                        Dim dict2 As Dictionary(Of Integer, String)
                        dict2 = New Dictionary(Of Integer, String)

                        ' The workorder of this row. It decides whether a new group starts before
                        ' the row's own line is added.
                        Dim wono2 As Object = nodeContent(xnode, "row[" & i & "]/int_workorder", "")

                        ' When the workorder changes, an account line is inserted after the last
                        ' article line ("2…") written so far. Example with workorders A, A, B: row
                        ' 0 finds no article line yet and inserts nothing; row 2 inserts the
                        ' account line after row 1's line. One more account line is appended at
                        ' the end of the file.
                        If usePrcId AndAlso wono2 <> "" AndAlso wono2 <> ordest1 Then
                            'på event stoppa in konton i filen på rätt plats
                            Dim lastIndex As Integer = dataList.FindLastIndex(Function(s) s.StartsWith("2"))
                            If lastIndex <> -1 Then
                                dataList.Insert(lastIndex + 1, Join(str_headerList.ToArray, ";"))
                            End If
                            ordersom6 = True
                            ordest1 = wono2
                        End If

                        ' Rows of type "T" become two-field text lines. A row whose name is empty
                        ' gives "1;".
                        If fromHTML(nodeContent(xnode, "row[" & i & "]/str_type_of_row", "")) = "T" Then
                            'Textrader för konto
                            For j = 1 To 2
                                dict2.Add(j, "")
                            Next

                            'Konto
                            dict2(1) = "1"  '2-konto, 1-Text
                            ' Line feeds are removed from the name so the text cannot split the
                            ' line in the file.
                            If fromHTML(nodeContent(xnode, "row[" & i & "]/str_name", "")) <> "" Then
                                dict2(2) = fromHTML(Replace(nodeContent(xnode, "row[" & i & "]/str_name", ""), vbLf, ""))
                            End If
                        Else

                            ' Non-text rows are prefilled for positions 1 to 35 so that every
                            ' column exists. The article line therefore has 35 fields and stops
                            ' before the last name in head.
                            For j = 1 To 35
                                dict2.Add(j, "")
                            Next

                            'Rader för artikel
                            dict2(Array.IndexOf(head, "Posttyp")) = "2"

                            ' Empty values leave the prefilled empty field in place, so optional
                            ' data never shifts later columns.
                            If fromHTML(nodeContent(xnode, "row[" & i & "]/str_imported_articleno", "")) <> "" Then
                                dict2(Array.IndexOf(head, "Artikelnummer")) = fromHTML(nodeContent(xnode, "row[" & i & "]/str_imported_articleno", ""))
                            End If

                            If fromHTML(nodeContent(xnode, "row[" & i & "]/str_name", "")) <> "" Then
                                dict2(Array.IndexOf(head, "ArtikelbenämningFritext")) = fromHTML(nodeContent(xnode, "row[" & i & "]/str_name", ""))
                            End If

                            If fromHTML(nodeContent(xnode, "row[" & i & "]/str_unit", "")) <> "" Then
                                dict2(Array.IndexOf(head, "Enhet")) = fromHTML(nodeContent(xnode, "row[" & i & "]/str_unit", ""))
                            End If

                            If nodeContent(xnode, "row[" & i & "]/dec_quantity", "") <> "" Then
                                dict2(Array.IndexOf(head, "Kvantitet")) = nodeContent(xnode, "row[" & i & "]/dec_quantity", "")
                            End If

                            If nodeContent(xnode, "row[" & i & "]/dec_price", "") <> "" Then
                                dict2(Array.IndexOf(head, "A-pris")) = nodeContent(xnode, "row[" & i & "]/dec_price", "")
                            End If

                            ' Produktnr receives the row's workorder here, the same value that
                            ' drives the account-line grouping above.
                            If usePrcId = True Then
                                dict2(Array.IndexOf(head, "Produktnr")) = nodeContent(xnode, "row[" & i & "]/int_workorder", "")
                            End If

                            ' wono is the entry-level profit centre read before the loop, not a
                            ' value taken from the row.
                            If useWknoInsteadOfMindocno = True Then
                                dict2(Array.IndexOf(head, "Avdelningsnr")) = wono
                            End If

                            ' head contains "Rabatt" twice. IndexOf returns the first one, index
                            ' 6, so the discount goes there and the later Rabatt column stays
                            ' empty.
                            If nodeContent(xnode, "row[" & i & "]/dec_discount", "") <> "" Then
                                dict2(Array.IndexOf(head, "Rabatt")) = nodeContent(xnode, "row[" & i & "]/dec_discount", "")
                            End If

                            ' Rows without an article number get Momskod "25". Rows with one keep
                            ' the prefilled empty value.
                            If dict2(Array.IndexOf(head, "Artikelnummer")) = "" Then
                                dict2(Array.IndexOf(head, "Momskod")) = "25"
                            End If
                            ' Every article row carries the order-level project string, comma and
                            ' all, not a per-row project.
                            dict2(Array.IndexOf(head, "Projektnr")) = project
                        End If

                        'Sortera och lägg till data i dict2
                        keys = dict2.Keys.ToArray
                        Array.Sort(keys)

                        dict2Listan = New List(Of String)

                        ' Runs up to the largest key: 2 for text rows and 35 for article rows. The
                        ' HtmlDecode here applies after fromHTML was already applied above.
                        For j = 1 To keys(keys.Length - 1)
                            If dict2.ContainsKey(j) Then
                                dict2Listan.Add(System.Web.HttpUtility.HtmlDecode(dict2(j)))
                            Else
                                dict2Listan.Add("")
                            End If
                        Next

                        'Lägga till dataradern i output
                        dataList.Add(Join(dict2Listan.ToArray, ";"))
                    Next

                    'leverantörsfakturor kopplade på denna order
                    If rs1("str_parameter11") = "1" Then
                        ' With parameter11 set to "1", lists the distinct supplier invoices linked
                        ' to this preinvoice, leaving out rows flagged with int_exclude. Each
                        ' listed invoice gets its PDF written next to the export file.
                        Dim cmd2 = "select distinct bin_invoice, str_supplier_name, str_invoice_number, int_documentno from supplierinvoice with(nolock), supplierinvoice_line with(nolock) " & _
                                   "where int_supplierinvoice = supplierinvoice.id and int_preinvoice = @int_preinvoice and isnull(int_exclude, 0) = 0"
                        Dim cmd1 = New SqlClient.SqlCommand(cmd2, conn4)
                        ' int_writebackid links the entry to its preinvoice. The same value is
                        ' also part of each PDF name below.
                        cmd1.Parameters.AddWithValue("@int_preinvoice", rs2("int_writebackid"))
                        Using rs1_1 = cmd1.ExecuteReader
                        Dim bin_pdfdata As Byte()
                        Dim str_suppliername As String
                        Dim str_invoicenumber As String
                        Dim int_documentno As String
                        Dim str_filename As String
                        While rs1_1.Read
                            bin_pdfdata = rs1_1("bin_invoice")
                            str_suppliername = Trim(rs1_1("str_supplier_name"))
                            str_invoicenumber = Trim(rs1_1("str_invoice_number"))
                            int_documentno = Trim(rs1_1("int_documentno"))
                            ' The file name is supplier name, invoice number, document number and
                            ' writeback id, with everything except ASCII letters and digits
                            ' removed. Example: "A&B", "F-12", 7 and 55 give "ABF12755.pdf";
                            ' letters such as å are removed as well.
                            str_filename = String.Format("{0}{1}{2}{3}", str_suppliername, str_invoicenumber, int_documentno, rs2("int_writebackid"))
                            str_filename = Regex.Replace(str_filename, "[^a-zA-Z\d]", "") + ".pdf"
                            ' Append is False, so an existing file with the same name is
                            ' replaced.
                            My.Computer.FileSystem.WriteAllBytes(Path.Combine(exportpath, str_filename), bin_pdfdata, False)
                            ' Each PDF adds a type-3 line holding its file name. These lines come
                            ' after all row lines and before the final account line.
                            dataList.Add(String.Format("3;{0}", str_filename))
                        End While
                        rs1_1.Close()
                        End Using
                    End If

                    'Run it!
                    If usePrcId = True Then
                        ' The closing account line, added after the PDF lines. It is appended
                        ' whenever usePrcId is set, even when no row had a workorder.
                        dataList.Add(Join(str_headerList.ToArray, ";"))
                    End If

                    ' Everything is written in one go. fil.Close flushes the text before the
                    ' rename to .txt.
                    fil.Write(Join(dataList.ToArray, vbNewLine))
                    fil.Close()

                    File.Move(tempFileName, Path.Combine(Path.GetDirectoryName(tempFileName), Path.GetFileNameWithoutExtension(tempFileName) & ".txt"))
                    If rs2("int_task") = 0 Then
                        fileCreated = 1
                    End If
                    myString = myString & Join(dataList.ToArray, vbNewLine)
                    End Using

                ' Supplier-invoice export. It only writes a file when the data's int_status is
                ' "3". For any other status the completion update still runs, with readback 0.
                Case 3  'leverantörsfakturor
                    Try
                        Dim x As Object = rs2("str_data")
                        Dim xmlDoc As XDocument = XDocument.Parse(String.Format("<syncdata>{0}</syncdata>", x))
                    Catch error0 As Exception
                    End Try

                    ' Failures in this branch are logged with their own message and rethrown. The
                    ' outer Catch then records the error and updates the supplierinvoice row.
                    Try

                        Dim usePrcId As Boolean = False
                        Dim referenceWhoIsAssigner As Boolean = False

                        If rs1("str_parameter12") = "1" Then
                            usePrcId = True
                        End If

                        ' parameter16 adds a leading "Prel" line, before the header line.
                        If rs1("str_parameter16") = "1" Then
                            referenceWhoIsAssigner = True
                        End If

                        ' int_status is compared as text with "3". A missing node yields
                        ' vbNullChar, which never matches, so no file is written.
                        If nodeContent(rs2("str_data"), "int_status", vbNullChar) = CStr(3) Then

                            log("externalSyncObjecttypeSupplierinvoice")

                            'grunddata innan alla buntar.
                            Dim rowIdent As String = "Ref4"
                            ' The base name of this temp file is reused below as the PDF name, so
                            ' the export file and its image share one name.
                            Dim fileName As String = String.Format("supplierinvoice-{0}-{1}.temp", nodeContent(rs2("str_data"), "id", "xxx"), Guid.NewGuid.ToString())

                            Dim tempFileName As Object = exportpath & "\" & fileName
                            Using fil As StreamWriter = My.Computer.FileSystem.OpenTextFileWriter(tempFileName, True)

                            'Data
                            Dim dataList As New List(Of String) 'innehåller datarader

                            ' With the flag set, the file starts with "Prel". The "3;,W  N" header
                            ' with the client number follows either way.
                            If referenceWhoIsAssigner = True Then
                                dataList.Add("Prel")
                            End If


                            'Första samlingsposten
                            dataList.Add("3;,W  N" & rs1("str_parameter6"))

                            'Grunddata för alla fakturor
                            Dim head As Array = Split("Fnr;Ptyp(1);Lnr;Lnamn;Dat;Ffdat;Moms;Bel;Ref;Ref2;Ref3;Ref4;Betv;Vkod;Faktor;Skurs;Vbel;Rbkod;Bets;Belast;Ansv;Attest;Bildfil", ";") 'grunddata för faktura
                            ' The 23-name invoice layout is emitted from index 0, not 1, so each
                            ' invoice line starts with an empty Fnr field. For example, the line
                            ' begins ";1;" followed by the supplier number.
                            Dim tempRef As String = ""
                            Dim vatamount As String

                            Dim bel As String
                            Try
                                ' The organisation number is preferred as the reference. The
                                ' invoice number is used only when the organisation number is
                                ' empty.
                                If nodeContent(rs2("str_data"), "str_organisation_number", "") <> "" Then
                                    tempRef = nodeContent(rs2("str_data"), "str_organisation_number", "")
                                Else
                                    tempRef = nodeContent(rs2("str_data"), "str_invoice_number", "")
                                End If
                            Catch ex As Exception
                                log(String.Format("Error on setting ref data {0} - {1} - {2}", ex.Message, ex.InnerException?.Message, ex.StackTrace))
                                Throw
                            End Try

                            Try
                                ' Amount and VAT are kept as text exactly as they appear in the
                                ' data, defaulting to "0" when the node is missing.
                                bel = nodeContent(rs2("str_data"), "dec_total", "0")
                                vatamount = nodeContent(rs2("str_data"), "dec_vat_amount", "0")

                                ' Credit invoices ("K") get a leading minus on both values as
                                ' text: "100,00" becomes "-100,00".
                                If nodeContent(rs2("str_data"), "str_type_of_invoice", vbNullChar) = "K" Then
                                    bel = "-" & bel
                                    vatamount = "-" & vatamount
                                End If
                            Catch e As Exception
                                log(String.Format("Error on setting bel and moms {0} - {1} - {2}", e.Message, e.InnerException?.Message, e.StackTrace))
                                Throw
                            End Try

                            Dim attachedPdf As String = ""
                            ' With parameter11 set to "1", the invoice's stored PDF is written
                            ' next to the export file and named in the Bildfil column. With no
                            ' matching row, Bildfil stays empty.
                            If rs1("str_parameter11") = "1" Then
                                Try
                                    Dim sql = "select bin_invoice from supplierinvoice where id = @int_writebackid"
                                    Dim cmd1 = New SqlClient.SqlCommand(sql, conn4)
                                    cmd1.Parameters.AddWithValue("@int_writebackid", rs2("int_writebackid"))
                                    Dim rs1_1 = cmd1.ExecuteReader
                                    If rs1_1.Read Then
                                        Dim bin_pdfdata As Byte() = rs1_1("bin_invoice")
                                        ' Example: the temp file supplierinvoice-42-<guid>.temp
                                        ' gives the PDF supplierinvoice-42-<guid>.pdf.
                                        attachedPdf = String.Format("{0}.pdf", Path.GetFileNameWithoutExtension(fileName))
                                        My.Computer.FileSystem.WriteAllBytes(Path.Combine(exportpath, attachedPdf), bin_pdfdata, True)
                                    End If
                                    rs1_1.Close()
                                Catch ex As Exception
                                    log(String.Format("Error on retreiving pdf file name {0} - {1} - {2}", ex.Message, ex.InnerException?.Message, ex.StackTrace))
                                    Throw
                                End Try
                            End If

                            Dim dict2 As Dictionary(Of Integer, String)
                            Try
                                dict2 = New Dictionary(Of Integer, String)
                                ' Columns are looked up by name in head, and Ptyp(1) "1" marks the
                                ' invoice line. Dashes are stripped from the dates, so a
                                ' yyyy-MM-dd value becomes yyyyMMdd.
                                dict2.Add(Array.IndexOf(head, "Ptyp(1)"), "1")
                                dict2.Add(Array.IndexOf(head, "Lnr"), nodeContent(rs2("str_data"), "str_supplier_number", ""))
                                dict2.Add(Array.IndexOf(head, "Lnamn"), nodeContent(rs2("str_data"), "str_supplier_name", ""))
                                dict2.Add(Array.IndexOf(head, "Dat"), Replace(nodeContent(rs2("str_data"), "str_invoice_date", ""), "-", ""))
                                dict2.Add(Array.IndexOf(head, "Ffdat"), Replace(nodeContent(rs2("str_data"), "str_due_date", ""), "-", ""))
                                dict2.Add(Array.IndexOf(head, "Bel"), bel)
                                dict2.Add(Array.IndexOf(head, "Moms"), vatamount)
                                dict2.Add(Array.IndexOf(head, "Ref"), tempRef)
                                dict2.Add(Array.IndexOf(head, "Vkod"), nodeContent(rs2("str_data"), "str_currency_code", ""))
                                dict2.Add(Array.IndexOf(head, "Attest"), "J")
                                dict2.Add(Array.IndexOf(head, "Bildfil"), attachedPdf)
                                ' Ref4 carries the id of the sync entry. rowIdent is fixed in this
                                ' branch and has no setting to change it.
                                dict2.Add(Array.IndexOf(head, rowIdent), rs2("id"))
                            Catch ex As Exception
                                log(String.Format("Error on creating data dictionary {0} - {1} - {2}", ex.Message, ex.InnerException?.Message, ex.StackTrace))
                                Throw
                            End Try

                            'Sortera och lägg till data i dict2
                            Dim keys As Integer() = dict2.Keys.ToArray
                            Array.Sort(keys)
                            Dim dict2Listan As List(Of String) = New List(Of String)
                            ' Covers index 0 to the last index, so each line has exactly as many
                            ' fields as head has names.
                            For i As Integer = 0 To head.Length - 1
                                If dict2.ContainsKey(i) Then
                                    dict2Listan.Add(System.Web.HttpUtility.HtmlDecode(dict2(i)))
                                Else
                                    dict2Listan.Add("")
                                End If
                            Next

                            dataList.Add(Join(dict2Listan.ToArray, ";")) 'Lägger till dataradern i output

                            'Kontorader
                            'Grunddata för kontonivån
                            head = Split("Fnr;Ptyp(2);Kto;Ukto;Avd;Prod;Proj;Ant;Bel;Text;Vbel;Period", ";")

                            ' Rows are counted by "<row>" occurrences and read as row[0], row[1]
                            ' and so on.
                            Dim occurance = occurrences(rs2("str_data"), "<row>")
                            For i As Integer = 0 To occurance - 1

                                ' Only rows with int_insertspcs "1" become account lines. All
                                ' other rows are skipped entirely.
                                If nodeContent(rs2("str_data"), String.Format("row[{0}]/int_insertspcs", i), "") = "1" Then

                                    Dim accnum As String = ""
                                    Dim name As String = ""
                                    Dim project As String = ""
                                    Dim quantity As String = ""
                                    Dim amount As String = ""
                                    Dim accrualStart As String = ""
                                    Dim avd As String = ""
                                    Dim prc As String = ""
                                    Dim period As String = ""
                                    Dim ptyp As String = ""

                                    Try
                                        If nodeContent(rs2("str_data"), String.Format("row[{0}]/str_account_number", i), "") <> "" Then
                                            accnum = nodeContent(rs2("str_data"), String.Format("row[{0}]/str_account_number", i), "")
                                        End If

                                        ' parameter15 set to "1" puts the supplier name in every
                                        ' account line's Text field. Otherwise each row's own
                                        ' account text is used.
                                        If Trim(rs1("str_parameter15")) = "1" Then
                                            If nodeContent(rs2("str_data"), "str_supplier_name", "") <> "" Then
                                                name = nodeContent(rs2("str_data"), "str_supplier_name", "")
                                            End If
                                        Else
                                            If nodeContent(rs2("str_data"), String.Format("row[{0}]/str_account_text", i), "") <> "" Then
                                                name = nodeContent(rs2("str_data"), String.Format("row[{0}]/str_account_text", i), "")
                                            End If
                                        End If

                                        If nodeContent(rs2("str_data"), String.Format("row[{0}]/str_project", i), "") <> "" Then
                                            project = nodeContent(rs2("str_data"), String.Format("row[{0}]/str_project", i), "")

                                            ' This project gets the comma insertion but no
                                            ' 8-character limit, unlike the order and invoice
                                            ' projects.
                                            If project.Length > 4 And prosjektStart <> 0 Then
                                                project = project.Substring(0, prosjektStart) & "," & project.Substring(prosjektStart)
                                            End If
                                        End If

                                        If nodeContent(rs2("str_data"), String.Format("row[{0}]/dec_quantity", i), "") <> "" Then
                                            quantity = nodeContent(rs2("str_data"), String.Format("row[{0}]/dec_quantity", i), "")
                                        End If

                                        If usePrcId = True Then
                                            prc = nodeContent(rs2("str_data"), String.Format("row[{0}]/int_workorder", i), "")
                                        End If

                                        If nodeContent(rs2("str_data"), String.Format("row[{0}]/dec_amount", i), "") <> "" Then
                                            amount = nodeContent(rs2("str_data"), String.Format("row[{0}]/dec_amount", i), "")
                                        End If

                                        If nodeContent(rs2("str_data"), String.Format("row[{0}]/str_profit_centre", i), "") <> "" Then
                                            ' Commas in the profit centre become periods.
                                            avd = Replace(nodeContent(rs2("str_data"), String.Format("row[{0}]/str_profit_centre", i), ""), ",", ".")
                                        End If

                                        If nodeContent(rs2("str_data"), String.Format("row[{0}]/time_accrual_start_date", i), "") <> "" Then
                                            accrualStart = toSQLstr(Replace(nodeContent(rs2("str_data"), String.Format("row[{0}]/time_accrual_start_date", i), ""), ",", "."))
                                        End If

                                        If nodeContent(rs2("str_data"), String.Format("row[{0}]/int_accrual_months", i), "") <> "" Then
                                            ptyp = toSQLint(Replace(nodeContent(rs2("str_data"), String.Format("row[{0}]/int_accrual_months", i), ""), ",", "."))
                                        End If

                                        ' A period is only built when both accrual values are
                                        ' present; otherwise the Period field stays empty. The
                                        ' start must match yyyy-MM-dd exactly, or ParseExact
                                        ' throws and the entry fails.
                                        If nodeContent(rs2("str_data"), String.Format("row[{0}]/time_accrual_start_date", i), "") <> "" And nodeContent(rs2("str_data"), String.Format("row[{0}]/int_accrual_months", i), "") <> "" Then

                                            Dim startDate = Date.ParseExact(accrualStart, "yyyy-MM-dd", Nothing)
                                            ' The end is the start plus the given months, minus
                                            ' one day. Starting on day 1 of a month with 3 months
                                            ' ends on the last day of the third month, so both
                                            ' ends fall inside the period.
                                            Dim endDate = startDate.AddMonths(ptyp).AddDays(-1)

                                            ' Both dates are formatted yyMMdd and joined with "-",
                                            ' giving a 13-character range.
                                            period = String.Concat(startDate.ToString("yyMMdd", CultureInfo.InvariantCulture), "-", endDate.ToString("yyMMdd", CultureInfo.InvariantCulture))

                                        End If
                                    Catch ex As Exception
                                        log(String.Format("Error on reading/mapping row data {0} - {1} - {2}", ex.Message, ex.InnerException?.Message, ex.StackTrace))
                                        Throw
                                    End Try

                                    'Spara undan kontonivån

                                    dict2 = New Dictionary(Of Integer, String)
                                    ' Ptyp(2) "2" marks an account line. Every other column comes
                                    ' from the values gathered above, so an empty value leaves an
                                    ' empty field.
                                    dict2.Add(Array.IndexOf(head, "Ptyp(2)"), "2")
                                    dict2.Add(Array.IndexOf(head, "Kto"), accnum)
                                    dict2.Add(Array.IndexOf(head, "Text"), name)
                                    dict2.Add(Array.IndexOf(head, "Proj"), project)
                                    dict2.Add(Array.IndexOf(head, "Ant"), quantity)
                                    dict2.Add(Array.IndexOf(head, "Bel"), amount)
                                    dict2.Add(Array.IndexOf(head, "Avd"), avd)
                                    dict2.Add(Array.IndexOf(head, "Prod"), prc)
                                    dict2.Add(Array.IndexOf(head, "Period"), period)

                                    'Sortera och lägg till data i dict2
                                    keys = dict2.Keys.ToArray
                                    Array.Sort(keys)
                                    dict2Listan = New List(Of String)
                                    ' The loop runs over all 12 account columns.
                                    For col As Integer = 0 To head.Length - 1
                                        If dict2.ContainsKey(col) Then
                                            dict2Listan.Add(System.Web.HttpUtility.HtmlDecode(dict2(col)))
                                        Else
                                            dict2Listan.Add("")
                                        End If
                                    Next
                                    dataList.Add(Join(dict2Listan.ToArray, ";")) 'Lägger till dataradern i output
                                End If
                            Next

                            'Levantörsgrunddata
                            'Grunddata för leverantören
                            head = Split("Fnr;Ptyp(3);Lnr;Namn;Co;Adr;Padr;Pg;Bg;Bankkto;Auto;Ref;Refnamn;Tel;Fax;Mobil;Email;Hemsida;Vkod;Rbkod;Bets;Badr;Swift;Belast;Kdeb", ";")

                            'Grunddata för kommentarer
                            head = Split("Fnr;Ptyp(4);Dat;Ffdat;Ref;Ref2;Ref3;Ref4;Betv", ";")
                            ' Always true here, because the enclosing If already required status
                            ' "3". The comparison with the number 3 converts the text to a number.
                            ' It adds a type-4 line holding only the due date.
                            If nodeContent(rs2("str_data"), "int_status", vbNullChar) = 3 Then
                                dict2 = New Dictionary(Of Integer, String)
                                dict2.Add(Array.IndexOf(head, "Ptyp(4)"), "4")
                                dict2.Add(Array.IndexOf(head, "Ffdat"), Replace(nodeContent(rs2("str_data"), "str_due_date", ""), "-", ""))

                                keys = dict2.Keys.ToArray
                                Array.Sort(keys)
                                dict2Listan = New List(Of String)
                                ' Nine columns, so the line reads ";4;;" plus the due date
                                ' followed by five empty fields.
                                For i As Integer = 0 To head.Length - 1
                                    If dict2.ContainsKey(i) Then
                                        dict2Listan.Add(System.Web.HttpUtility.HtmlDecode(dict2(i)))
                                    Else
                                        dict2Listan.Add("")
                                    End If
                                Next

                                dataList.Add(Join(dict2Listan.ToArray, ";"))
                            End If

                            'Run it!
                            Try
                                ' The write and the rename share one Try, so a failure in either
                                ' one is logged with the same message before the rethrow.
                                fil.Write(Join(dataList.ToArray, vbNewLine))
                                fil.Close()
                                File.Move(tempFileName, Path.Combine(Path.GetDirectoryName(tempFileName), Path.GetFileNameWithoutExtension(tempFileName) & ".txt"))
                            Catch ex As Exception
                                log(String.Format("Error on writing data to file {0} - {1} - {2}", ex.Message, ex.InnerException?.Message, ex.StackTrace))
                                Throw
                            End Try

                            ' As in the other branches, readback is 1 only for int_task 0.
                            If rs2("int_task") = 0 Then
                                fileCreated = 1
                            End If
                            myString = myString & Join(dataList.ToArray, vbNewLine)
                            End Using
                        End If

                    Catch error0 As Exception
                        ' Logs and rethrows so that the outer Catch still records the error and
                        ' adjusts the supplierinvoice status.
                        log(String.Format("Error in ApplyDomainKnowledge {0} - {1} - {2}", error0.Message, error0.InnerException?.Message, error0.StackTrace))
                        Throw
                    End Try

                Case 4  'export of supplier
                    ' Supplier export: one header line and one supplier line.
                    log("externalSynkObjectTypeSupplier")

                    Try
                        Dim x As Object = rs2("str_data")
                        Dim xmlDoc As XDocument = XDocument.Parse(String.Format("<syncdata>{0}</syncdata>", x))
                    Catch error0 As Exception

                    End Try

                    ' Only checked when int_task is 0. HandleBriljantError receives the message.
                    If nodeContent(rs2("str_data"), "str_number", "") = "" And rs2("int_task") = 0 Then
                        HandleBriljantError("Supplier must have a suppliernumber")
                    End If

                    'grunddata innan alla buntar.
                    Dim fileName As String = String.Format("supplier-{0}-{1}.temp", nodeContent(rs2("str_data"), "id", "xxx"), Guid.NewGuid.ToString())

                    Dim tempFileName As Object = exportpath & "\" & fileName
                    ' Unlike the other branches, this writer is not in a Using block. It is closed
                    ' explicitly just before the rename.
                    Dim fil As StreamWriter = My.Computer.FileSystem.OpenTextFileWriter(tempFileName, True)

                    'Data
                    Dim dataList As New List(Of String) 'innehåller datarader

                    'Första samlingsposten
                    dataList.Add("9;,W   " & rs1("str_parameter6"))

                    'Grunddata for leverantor
                    Dim head As Array = Split("First;Leverantörsnr;Namn;Coadress;Adress;Postadress;Kontonr;Kontotillval;Betvillkor;Plusgironr;Bankgironr;Bankkontonr;Avvikandebetväg;Typavleverantör;Kundnr;Landkod;Inköpföregår;Inköpiår;Kontaktperson;Telefonnr;Faxnr;Valutakod;Riksbankskod;Betalningssätt;Bankadress;Swiftadress;Belastningskod;Kostnadsdebitering;Mobiltelnr;E-mail-adress;Hemsida;Språkkod;Adressrad4;OCR-kontroll;Attestansvarig;Vat-Nr", ";")

                    Dim dict2 As Dictionary(Of Integer, String)
                    dict2 = New Dictionary(Of Integer, String)

                    ' The 36-name supplier layout is filled by column name. The header line added
                    ' above is "9;,W", three spaces and the client number.
                    dict2.Add(Array.IndexOf(head, "Leverantörsnr"), nodeContent(rs2("str_data"), "str_number", ""))
                    dict2.Add(Array.IndexOf(head, "Namn"), nodeContent(rs2("str_data"), "str_name", ""))
                    dict2.Add(Array.IndexOf(head, "Bankgironr"), nodeContent(rs2("str_data"), "str_bgiro", ""))
                    dict2.Add(Array.IndexOf(head, "Plusgironr"), nodeContent(rs2("str_data"), "str_pgiro", ""))
                    dict2.Add(Array.IndexOf(head, "Telefonnr"), nodeContent(rs2("str_data"), "str_telephone", ""))
                    dict2.Add(Array.IndexOf(head, "Faxnr"), nodeContent(rs2("str_data"), "str_telephone2", ""))
                    dict2.Add(Array.IndexOf(head, "Adress"), nodeContent(rs2("str_data"), "str_mailing_address", ""))
                    ' Postal code and city share one field, separated by a space.
                    dict2.Add(Array.IndexOf(head, "Postadress"), nodeContent(rs2("str_data"), "str_zipcode", "") & " " & nodeContent(rs2("str_data"), "str_city", ""))
                    dict2.Add(Array.IndexOf(head, "Hemsida"), nodeContent(rs2("str_data"), "str_www", ""))
                    dict2.Add(Array.IndexOf(head, "E-mail-adress"), nodeContent(rs2("str_data"), "str_email", ""))
                    dict2.Add(Array.IndexOf(head, "Adressrad4"), rs2("id")) 'Använd Adressrad4 till referens.

                    Dim dict2keys As Array = dict2.Keys.ToArray
                    Array.Sort(dict2keys)
                    ' The line starts with the fixed fields "99" and "leverantör", followed by the
                    ' columns.
                    Dim dict2List As List(Of String) = New String() {"99", "leverantör"}.ToList
                    ' Positions 1 to 36 are emitted, but the last column index is 35, so the line
                    ' always ends with one extra empty field.
                    For i = 1 To 36
                        If dict2.ContainsKey(i) Then
                            dict2List.Add(System.Web.HttpUtility.HtmlDecode(dict2(i)))
                        Else
                            dict2List.Add("")
                        End If
                    Next
                    dataList.Add(Join(dict2List.ToArray, ";"))

                    ' The file is written, closed and renamed from .temp to .txt, the same as in
                    ' the other branches.
                    fil.Write(Join(dataList.ToArray, vbNewLine))
                    fil.Close()
                    File.Move(tempFileName, Path.Combine(Path.GetDirectoryName(tempFileName), Path.GetFileNameWithoutExtension(tempFileName) & ".txt"))
                    If rs2("int_task") = 0 Then
                        fileCreated = 1
                    End If
                    myString = myString & Join(dataList.ToArray, vbNewLine)
            End Select

            ' Reached by types 1 to 4 and by unmatched types. Type 0 has already returned.
            log("Completed processing external_sync.id: " & id)
            ' time_completed is set by the database clock. The file text and the readback flag are
            ' stored together with it.
            Dim q3 = "update external_sync set time_completed = getdate(), str_debugdata = @str_debugdata, int_readback = @int_readback where id = @id"

            query = New SqlClient.SqlCommand(q3, conn3)
            query.Parameters.AddWithValue("@str_debugdata", myString)
            ' int_readback is 1 only when a file was written for int_task 0, as set in each
            ' branch.
            query.Parameters.AddWithValue("@int_readback", fileCreated)
            query.Parameters.AddWithValue("@id", id)
            query.ExecuteNonQuery()
            If sync_debug = True Then
                log("Completed processEntry")
            End If
        Catch error1 As Exception
            ' Any failure in types 1 to 4, or in this update itself, ends up here.
            log("Aborted processing external_sync.id: " & id)
            log(error1.ToString)
            Try
                Dim q3 As String = "update external_sync set str_error = @str_error, str_debugdata = @str_debugdata where id = @id"
                query = New SqlClient.SqlCommand(q3, conn3)
                ' Stores Err.Description together with the full exception text. The debug text
                ' holds whatever was built before the failure.
                query.Parameters.AddWithValue("@str_error", Err.Description & " - " & error1.ToString)
                query.Parameters.AddWithValue("@str_debugdata", myString)
                query.Parameters.AddWithValue("@id", id)
                query.ExecuteNonQuery()
                ' Invoice failures are copied to the linked preinvoice, cut to 255 characters.
                ' Because And evaluates both sides, rs2("int_objecttype") is read even when the
                ' writeback id is null.
                If Not IsDBNull(rs2("int_writebackid")) And rs2("int_objecttype") = 2 Then
                    log("Setting exporterror on preinvoice with id " & rs2("int_writebackid"))
                    query = New SqlClient.SqlCommand("update preinvoice set str_exporterror = @str_exporterror where id = @id", conn3)
                    query.Parameters.AddWithValue("@str_exporterror", Left(Err.Description, 255))
                    query.Parameters.AddWithValue("@id", rs2("int_writebackid"))
                    query.ExecuteNonQuery()
                End If
                ' Supplier-invoice failures set the error text and adjust the status: 2 with no
                ' document number goes to 1, 3 goes to 6, and any other status is left as it was.
                If Not IsDBNull(rs2("int_writebackid")) And rs2("int_objecttype") = 3 Then
                    log("Setting exporterror and status on supplierinvoice with id " & rs2("int_writebackid"))
                    query = New SqlClient.SqlCommand("update supplierinvoice set str_exporterror = @str_exporterror, " & _
                                                     "int_status = (case when int_status = 2 and isnull(int_documentno, 0) = 0 then 1 " & _
                                                     "when int_status = 3 then 6 else int_status end) " & _
                                                     "where id = @id", conn3)
                    query.Parameters.AddWithValue("@str_exporterror", Left(Err.Description, 255))
                    query.Parameters.AddWithValue("@id", rs2("int_writebackid"))
                    query.ExecuteNonQuery()
                End If
            Catch error2 As Exception
                ' A failure while recording the error is only logged. It does not escape, so
                ' syncStatus below is still set.
                log(error2.ToString)
            End Try
        End Try
        ' Set after both success and handled failure. It is skipped only for type 0 and for a
        ' non-numeric parameter9.
        syncStatus = True
    End Sub
End Module
