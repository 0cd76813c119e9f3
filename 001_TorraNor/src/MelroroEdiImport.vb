' Imports supplier order files from configured folders into edinote and edinote_line rows.
' syncHandlerEdiImport picks a handler from the current record's resource type. Each handler opens
' the shared module connection and, for every file in its folder, checks it with ValidateEdiFile,
' reads its rows with ReadEdiLines, inserts the header and then the lines, asks a web page to
' update prices and moves the file into a history subfolder. Supplier-specific work sits in paired
' EdiHeader and EdiRow subclasses, chosen by the Create factories from an EdiSupplier value; they
' split EDIFACT text on apostrophes, plus signs and colons, or read XML elements. The record rs1,
' the connection string dsn and the connection conn are module-level state shared by handlers and
' helpers, so each helper's expectation about whether conn is open or closed on entry must be
' kept. The remaining helpers look up or create article, unit and supplier values in the article
' and object_value tables.
Imports System.IO
Imports System.Text.RegularExpressions


Public Module MelroroEdiImport

    ''' <summary>
    ''' Opens conn itself and closes it again, so conn must be closed on entry. The query returns
    ''' one more than the highest int_no stored under the named property: with a highest int_no of 7
    ''' the result is 8, and with no values, or with an unknown property name whose subquery yields
    ''' NULL, isnull turns the empty max into 0 and the result is 1.
    ''' </summary>
    Function NextObjectValueNumber(propertyName As String, ByRef conn As SqlClient.SqlConnection) As Integer
        Dim number As Integer
        conn.Open()
        Dim command As New SqlClient.SqlCommand("select isnull(max(int_no), 0) + 1 as int_no from object_value where int_property = (select id from object_property where str_name = @str_name)", conn)
        command.Parameters.AddWithValue("@str_name", propertyName)
        number = command.ExecuteScalar
        conn.Close()
        Return number
    End Function

    Function ObjectPropertyValueNameExists(propertyName As String, propertyValueName As String, ByRef conn As SqlClient.SqlConnection) As Boolean

    End Function

    Function AddPropertyValue(propertyName As String, propertyValueName As String, ByRef conn As SqlClient.SqlConnection)
        conn.Open()
        conn.Close()
    End Function


    ''' <summary>
    ''' Member names match EDIFACT segment tags, and the parsers compare each segment's first
    ''' element with Member.ToString. Only the names matter, so renaming a member stops that tag
    ''' from matching anywhere.
    ''' </summary>
    Enum EDI
        UNA ' service advice item
        UNB ' interchange header segment
        UNH ' message header segment
        MSG ' message header segment (Invoic)
        IFT
        ODI
        TVL
        PDI
        APD
        DTM ' date/time/period segment
        BGM ' beginning of message segment
        RFF ' reference segment 
        NAD 'name and address
        CTA 'contact information
        LIN 'line item segment
        PIA 'product identification segment
        IMD 'item description segment
        QTY 'quantity segment
        MOA 'monetary amount segment
        PRI 'price details segment
        ALC 'allowance or charge segment
        PCD 'percentage details segment
    End Enum

    ''' <summary>
    ''' Selects the header and row subclasses in EdiHeader.Create and EdiRow.Create; a new supplier
    ''' needs a member here and a case in both factories.
    ''' </summary>
    Enum EdiSupplier
        Dhal
        Ahlsell
        Solar
        Elektroskandia
        Lindab
        Selga
        Copiax
        Lundagrossiten
        BeijerByggmaterial
        Onninen
        Bevego
    End Enum

    ''' <summary>
    ''' Dispatches on the resource type of the current record rs1; a type not listed here does
    ''' nothing. Any exception a handler lets through, such as a missing folder or a non-numeric
    ''' str_parameter3, is logged here, and conn is closed here because the handler's own Close at
    ''' its end is then skipped.
    ''' </summary>
    Public Sub syncHandlerEdiImport()
        Try
            Select Case rs1("int_resourcetype")
                Case 148
                    syncHandlerDahl()
                Case 149
                    syncHandlerAhlsell()
                Case 150
                    syncHandlerSolar()
                Case 157
                    syncHandlerElektroskandia()
                Case 169
                    syncHandlerLindab()
                Case 197
                    syncHandlerSelga()
                Case 198
                    syncHandlerCopiax()
                Case 221
                    syncHandlerLundagrossiten()
                Case 222
                    syncHandlerBeijerByggmaterial()
                Case 242
                    syncHandlerOnninen()
                Case 245
                    syncHandlerBevego()
            End Select
        Catch ex As Exception
            log("Error syncHandlerEdiImport: " & ex.Message)
            If conn IsNot Nothing Then conn.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Like the other folder handlers, reads the customer number from str_parameter1, the folder
    ''' from str_parameter2 and an optional article supplier number from str_parameter3. It then
    ''' imports each file on its own inside a Try, so one bad file is logged and skipped without
    ''' stopping the rest of the folder.
    ''' </summary>
    Public Sub syncHandlerLindab()
        ' conn is the module-level connection; it stays open for the whole folder because
        ' ResolveSupplierName, Insert and InsertLines all run their commands on it without opening
        ' it.
        conn = New SqlClient.SqlConnection(dsn)
        conn.Open()
        Dim paramCustomerNumber = rs1("str_parameter1")
        Dim paramFolder = rs1("str_parameter2")
        ' -1 marks an absent supplier number: ResolveSupplierName then returns the default name
        ' without a query, and the header later gets 0 as its supplier number.
        Dim paramSupplierNumber As Integer = -1
        If (rs1("str_parameter3") <> "") Then
            ' Integer.Parse throws on text that is not a whole number; the exception leaves this
            ' handler before any file is read and is logged by syncHandlerEdiImport.
            paramSupplierNumber = Integer.Parse(rs1("str_parameter3"))
        End If

        ' A configured number picks the supplier name stored in object_value, with the given
        ' default when no stored value has that number; the result is what the file's supplier
        ' check compares against.
        Dim name As String = ResolveSupplierName(paramSupplierNumber, "Lindab")
        ' GetFiles lists only files directly in the folder, so files already moved into its
        ' history subfolder are not read again.
        Dim files() = IO.Directory.GetFiles(paramFolder)
        For Each filename In files
            Try
                ' A fresh header per file, since ValidateEdiFile fills its fields and Insert
                ' stores its new Id in it.
                Dim header = New LindabEdiHeader
                ' Both the supplier check and the customer check must pass; a file that fails
                ' either is left in the folder untouched and is checked again on every later run.
                If ValidateEdiFile(filename, paramCustomerNumber, name, header) Then
                    ' Assigning Nothing to the Integer field stores 0, so an unconfigured supplier
                    ' is written as int_supplier 0.
                    header.ArticleSupplierNumber = IIf(paramSupplierNumber < 0, Nothing, paramSupplierNumber)
                    header.Suppliername = name
                    ' Reads the file a second time, now for the line items that follow each LIN
                    ' segment.
                    Dim ediLines = ReadEdiLines(filename, EdiSupplier.Lindab, False)
                    ' Insert must run before InsertLines, because the lines take the note's new Id
                    ' as their parent.
                    header.Insert(conn)
                    header.InsertLines(conn, ediLines)
                    ' UpdatePrices logs and swallows its own errors, so a failed price update does
                    ' not keep the file from being moved.
                    UpdatePrices(header.Id)
                    ' Moved last, so any exception above leaves the file in the folder. Only when
                    ' the move itself fails do the header and lines stay in the database, and the
                    ' next run then imports the file again as a new edinote.
                    MoveFileToHistoryFolder(filename)
                End If
            Catch ex As Exception
                log("Error EDI syncHandlerSolar: " & ex.Message)
            End Try
        Next
        conn.Close()
    End Sub


    ''' <summary>
    ''' Same flow as the other handlers with the file read as XML: the checks parse whole documents
    ''' and rows come from OrderRows elements, the default tag of ReadEdiLines.
    ''' </summary>
    Public Sub syncHandlerElektroskandia()

        conn = New SqlClient.SqlConnection(dsn)
        conn.Open()
        Dim paramCustomerNumber = rs1("str_parameter1")
        Dim paramFolder = rs1("str_parameter2")
        Dim paramSupplierNumber As Integer = -1
        If (rs1("str_parameter3") <> "") Then
            paramSupplierNumber = Integer.Parse(rs1("str_parameter3"))
        End If

        Dim name As String = ResolveSupplierName(paramSupplierNumber, "Elektroskandia")
        Dim files() = IO.Directory.GetFiles(paramFolder)
        For Each filename In files
            Try
                Dim header = New ElectroscandiaEdiHeader
                ' The True argument makes ValidateEdiFile hand each entry whole to the predicates
                ' and drop the LIN cutoff that applies to EDIFACT.
                If ValidateEdiFile(filename, paramCustomerNumber, name, header, True) Then
                    header.ArticleSupplierNumber = IIf(paramSupplierNumber < 0, Nothing, paramSupplierNumber)
                    header.Suppliername = name
                    Dim ediLines = ReadEdiLines(filename, EdiSupplier.Elektroskandia, True)
                    header.Insert(conn)
                    header.InsertLines(conn, ediLines)
                    UpdatePrices(header.Id)
                    MoveFileToHistoryFolder(filename)
                End If
            Catch ex As Exception
                log("Error EDI syncHandlerElektroskandia: " & ex.Message)
            End Try
        Next
        conn.Close()
    End Sub

    ''' <summary>
    ''' Same XML flow as the other handlers; its rows are the tbl_OrderLine elements and its
    ''' supplier predicate accepts any file, so only the customer number decides.
    ''' </summary>
    Public Sub syncHandlerSelga()
        conn = New SqlClient.SqlConnection(dsn)
        conn.Open()
        Dim paramCustomerNumber = rs1("str_parameter1")
        Dim paramFolder = rs1("str_parameter2")
        Dim paramSupplierNumber As Integer = -1
        If (rs1("str_parameter3") <> "") Then
            paramSupplierNumber = Integer.Parse(rs1("str_parameter3"))
        End If

        Dim name As String = ResolveSupplierName(paramSupplierNumber, "Selga")
        Dim files() = IO.Directory.GetFiles(paramFolder)
        For Each filename In files
            Try
                Dim header = New SelgaEdiHeader
                If ValidateEdiFile(filename, paramCustomerNumber, name, header, True) Then
                    header.ArticleSupplierNumber = IIf(paramSupplierNumber < 0, Nothing, paramSupplierNumber)
                    header.Suppliername = name
                    Dim ediLines = ReadEdiLines(filename, EdiSupplier.Selga, True, "tbl_OrderLine")
                    header.Insert(conn)
                    header.InsertLines(conn, ediLines)
                    UpdatePrices(header.Id)
                    MoveFileToHistoryFolder(filename)
                End If
            Catch ex As Exception
                log("Error EDI syncHandlerSelga: " & ex.Message)
            End Try
        Next
        conn.Close()
    End Sub

    Public Sub syncHandlerFagerhult()

    End Sub


    Public Sub syncHandlerMalmbergs()

    End Sub

    ''' <summary>
    ''' Same EDIFACT flow as the other handlers, except that the supplier check is made against a
    ''' fixed literal instead of the resolved name.
    ''' </summary>
    Public Sub syncHandlerSolar()
        conn = New SqlClient.SqlConnection(dsn)
        conn.Open()
        Dim paramCustomerNumber = rs1("str_parameter1")
        Dim paramFolder = rs1("str_parameter2")
        Dim paramSupplierNumber As Integer = -1
        If (rs1("str_parameter3") <> "") Then
            paramSupplierNumber = Integer.Parse(rs1("str_parameter3"))
        End If

        Dim name As String = ResolveSupplierName(paramSupplierNumber, "Solar")
        Dim files() = IO.Directory.GetFiles(paramFolder)
        For Each filename In files
            Try
                Dim header = New SolarEdiHeader
                ' ValidateEdiFile stores the name it was given, here the literal, in Suppliername;
                ' the assignment two lines down replaces it with the resolved name before Insert
                ' writes it.
                If ValidateEdiFile(filename, paramCustomerNumber, "7332432000000", header) Then
                    header.ArticleSupplierNumber = IIf(paramSupplierNumber < 0, Nothing, paramSupplierNumber)
                    header.Suppliername = name

                    ' The optional arguments keep the EDIFACT path; this header's
                    ' PreProcessEdiFile returns the lines unchanged, so the file is read as one
                    ' segment per line.
                    Dim ediLines = ReadEdiLines(filename, EdiSupplier.Solar)
                    header.Insert(conn)
                    header.InsertLines(conn, ediLines)
                    UpdatePrices(header.Id)
                    MoveFileToHistoryFolder(filename)
                End If
            Catch ex As Exception
                log("Error EDI syncHandlerSolar: " & ex.Message)
            End Try
        Next
        conn.Close()
    End Sub

    ''' <summary>
    ''' Same EDIFACT flow as the other handlers; its PreProcessEdiFile cuts segments out of the
    ''' first physical line with a regular expression, so the whole message is expected on that
    ''' line.
    ''' </summary>
    Public Sub syncHandlerOnninen()
        conn = New SqlClient.SqlConnection(dsn)
        conn.Open()
        Dim paramCustomerNumber = rs1("str_parameter1")
        Dim paramFolder = rs1("str_parameter2")
        Dim paramSupplierNumber As Integer = -1
        If (rs1("str_parameter3") <> "") Then
            paramSupplierNumber = Integer.Parse(rs1("str_parameter3"))
        End If

        Dim name As String = ResolveSupplierName(paramSupplierNumber, "Onninen AB")
        Dim files() = IO.Directory.GetFiles(paramFolder)
        For Each filename In files
            Try
                Dim header = New OnninenEdiHeader
                If ValidateEdiFile(filename, paramCustomerNumber, name, header) Then
                    header.ArticleSupplierNumber = IIf(paramSupplierNumber < 0, Nothing, paramSupplierNumber)
                    header.Suppliername = name

                    Dim ediLines = ReadEdiLines(filename, EdiSupplier.Onninen)
                    header.Insert(conn)
                    header.InsertLines(conn, ediLines)
                    UpdatePrices(header.Id)
                    MoveFileToHistoryFolder(filename)
                End If
            Catch ex As Exception
                log("Error EDI syncHandlerSolar: " & ex.Message)
            End Try
        Next
        conn.Close()
    End Sub


    ''' <summary>
    ''' Same EDIFACT flow; Suppliername is not assigned here because ValidateEdiFile already stored
    ''' the resolved name in it.
    ''' </summary>
    Public Sub syncHandlerCopiax()
        conn = New SqlClient.SqlConnection(dsn)
        conn.Open()
        Dim paramCustomerNumber = rs1("str_parameter1")
        Dim paramFolder = rs1("str_parameter2")
        Dim paramSupplierNumber As Integer = -1
        If (rs1("str_parameter3") <> "") Then
            paramSupplierNumber = Integer.Parse(rs1("str_parameter3"))
        End If

        Dim name As String = ResolveSupplierName(paramSupplierNumber, "Copiax")
        Dim files() = IO.Directory.GetFiles(paramFolder)
        For Each filename In files
            Try
                Dim header = New CopiaxEdiHeader
                If ValidateEdiFile(filename, paramCustomerNumber, name, header) Then
                    header.ArticleSupplierNumber = IIf(paramSupplierNumber < 0, Nothing, paramSupplierNumber)

                    Dim ediLines = ReadEdiLines(filename, EdiSupplier.Copiax, False)
                    header.Insert(conn)
                    header.InsertLines(conn, ediLines)
                    UpdatePrices(header.Id)
                    MoveFileToHistoryFolder(filename)
                End If
            Catch ex As Exception
                log("Error EDI syncHandlerCopiax: " & ex.Message)
            End Try
        Next
        conn.Close()
    End Sub

    ''' <summary>
    ''' Same XML flow; rows are the OrderRader elements, and both the supplier and the customer
    ''' check are exact, case-insensitive matches on elements of the joined document.
    ''' </summary>
    Public Sub syncHandlerLundagrossiten()
        conn = New SqlClient.SqlConnection(dsn)
        conn.Open()
        Dim paramCustomerNumber = rs1("str_parameter1")
        Dim paramFolder = rs1("str_parameter2")
        Dim paramSupplierNumber As Integer = -1
        If (rs1("str_parameter3") <> "") Then
            paramSupplierNumber = Integer.Parse(rs1("str_parameter3"))
        End If

        Dim name As String = ResolveSupplierName(paramSupplierNumber, "Lundagrossisten")
        Dim files() = IO.Directory.GetFiles(paramFolder)
        For Each filename In files
            Try
                Dim header = New LundagrossitenEdiHeader
                If ValidateEdiFile(filename, paramCustomerNumber, name, header, True) Then
                    header.ArticleSupplierNumber = IIf(paramSupplierNumber < 0, Nothing, paramSupplierNumber)
                    header.Suppliername = name
                    Dim ediLines = ReadEdiLines(filename, EdiSupplier.Lundagrossiten, True, "OrderRader")
                    header.Insert(conn)
                    header.InsertLines(conn, ediLines)
                    UpdatePrices(header.Id)
                    MoveFileToHistoryFolder(filename)
                End If
            Catch ex As Exception
                log("Error EDI syncHandlerLundagrossiten: " & ex.Message)
            End Try
        Next
        conn.Close()
    End Sub

    ''' <summary>
    ''' Same XML flow; rows are the OrdrspLine elements, and the supplier check compares the
    ''' resolved name with the party name under the supplier's address.
    ''' </summary>
    Public Sub syncHandlerBeijerByggmaterial()
        conn = New SqlClient.SqlConnection(dsn)
        conn.Open()
        Dim paramCustomerNumber = rs1("str_parameter1")
        Dim paramFolder = rs1("str_parameter2")
        Dim paramSupplierNumber As Integer = -1
        If (rs1("str_parameter3") <> "") Then
            paramSupplierNumber = Integer.Parse(rs1("str_parameter3"))
        End If

        Dim name As String = ResolveSupplierName(paramSupplierNumber, "BEIJER BYGGMATERIAL AB")
        Dim files() = IO.Directory.GetFiles(paramFolder)
        For Each filename In files
            Try
                Dim header = New BeijerByggmaterialEdiHeader
                If ValidateEdiFile(filename, paramCustomerNumber, name, header, True) Then
                    header.ArticleSupplierNumber = IIf(paramSupplierNumber < 0, Nothing, paramSupplierNumber)
                    header.Suppliername = name
                    Dim ediLines = ReadEdiLines(filename, EdiSupplier.BeijerByggmaterial, True, "OrdrspLine")
                    header.Insert(conn)
                    header.InsertLines(conn, ediLines)
                    UpdatePrices(header.Id)
                    MoveFileToHistoryFolder(filename)
                End If
            Catch ex As Exception
                log("Error EDI syncHandlerBeijerByggmaterial: " & ex.Message)
            End Try
        Next
        conn.Close()
    End Sub

    ''' <summary>
    ''' Hands the current record and connection string to its own sync handler class and runs it;
    ''' conn is not opened here.
    ''' </summary>
    Public Sub syncHandlerBevego()
        Dim syncHandler = New BevegoSyncHandler(rs1, dsn)
        syncHandler.Run()
    End Sub

    ''' <summary>
    ''' Reads the file through the header's PreProcessEdiFile, runs both predicates over the header
    ''' part and fills the header through Parse. It returns True only when some entry satisfied the
    ''' supplier predicate and some entry, possibly another one, satisfied the customer predicate.
    ''' The header is parsed even when a check fails, so a predicate or parser that throws on the
    ''' file makes the calling handler log it and leave it in the folder.
    ''' </summary>
    Public Function ValidateEdiFile(filename As String, customerNumber As String, supplierName As String, ByRef headerObject As EdiHeader, Optional xmlFormat As Boolean = False) As Boolean
        Dim headerLines As New List(Of String())
        Dim supplierNameValid As Boolean = False
        Dim customerNumberValid As Boolean = False

        ' Preprocessing turns the raw lines into one entry per segment for EDIFACT, or into a
        ' single entry holding the whole document for the XML headers that join their lines.
        Dim fileLines() = headerObject.PreProcessEdiFile(IO.File.ReadAllLines(filename, System.Text.Encoding.Default))
        Dim lin As String

        For Each lin In fileLines
            ' Trim removes apostrophes at both ends, so a segment terminator left on by the
            ' preprocessing does not end up inside the last element.
            lin = lin.Trim("'")
            ' stop looking for supplier name in file after line item
            If Not xmlFormat And Left(lin, 3) = "LIN" Then
                Exit For
            End If

            ' OrElse keeps a True once found and skips further calls to that predicate, so the XML
            ' predicates, which parse the entry as a document, stop loading it once they have
            ' matched.
            supplierNameValid = supplierNameValid OrElse headerObject.SupplierNamePredicate(lin, supplierName)
            customerNumberValid = customerNumberValid OrElse headerObject.CustomerNumberPredicate(lin, customerNumber)

            If Not xmlFormat Then
                ' Splitting on plus gives the element array the EDIFACT parsers index into, e.g.
                ' DTM+137:x becomes {DTM, 137:x}, and the parsers then split element 1 on colons.
                headerLines.Add(lin.Split("+"))
            Else
                ' XML headers get the whole entry as a one-element array, which their parsers read
                ' back with headerLines.First.First.
                headerLines.Add(New String() {lin})
            End If
        Next

        ' Set before Parse so a parser could use it; handlers may overwrite it afterwards, as one
        ' does when it checked against a fixed literal.
        headerObject.Suppliername = supplierName
        headerObject.Parse(headerLines)

        Return supplierNameValid And customerNumberValid
    End Function

    ''' <summary>
    ''' Builds one EdiRow per line item. For XML each element named xmlRowsTag becomes a row; for
    ''' EDIFACT each LIN segment opens a section that collects every following segment until the
    ''' next LIN. The header object is created only to reuse its PreProcessEdiFile, so the file is
    ''' segmented exactly as in ValidateEdiFile.
    ''' </summary>
    Public Function ReadEdiLines(filename As String, supplierType As EdiSupplier, Optional xmlFormat As Boolean = False, Optional xmlRowsTag As String = "OrderRows") As List(Of EdiRow)
        Dim ediRows As New List(Of EdiRow)
        Dim fileLines = IO.File.ReadAllLines(filename, System.Text.Encoding.Default)
        Dim currentLine() As String
        Dim isLineSection As Boolean = False

        Dim headerTemp = EdiHeader.Create(supplierType)

        If xmlFormat Then
            Dim lines = headerTemp.PreProcessEdiFile(fileLines)
            Dim doc = New Xml.XmlDocument
            ' Only the first preprocessed entry is loaded, so the header's PreProcessEdiFile must
            ' put the whole document there; LoadXml throws on anything that is not one well-formed
            ' document, and the handler logs the file.
            doc.LoadXml(lines(0))
            ' GetElementsByTagName matches at any depth, in document order, by the element's
            ' qualified name.
            Dim rows = doc.GetElementsByTagName(xmlRowsTag)
            For Each row As Xml.XmlNode In rows
                ' Each row gets its own object from the factory; a row class whose XML Parser is
                ' empty yields rows holding only default values.
                Dim parsedRow = EdiRow.Create(supplierType)
                parsedRow.Parse(row)
                ediRows.Add(parsedRow)
            Next
        Else
            Dim lineSection As New List(Of String())

            Dim lines = headerTemp.PreProcessEdiFile(fileLines)
            For Each lin In lines
                ' A plus escaped with a question mark is data, not an element separator, so it is
                ' swapped for a placeholder before splitting and restored afterwards:
                ' IMD+F++:::A?+B becomes {IMD, F, , :::A?+B}, with the question mark kept in the
                ' value.
                If lin.Contains("?+") Then
                    Dim cleanStr = lin.Trim("'").Replace("?+", "%%")
                    currentLine = cleanStr.Split("+")
                    For i = 0 To UBound(currentLine)
                        currentLine(i) = currentLine(i).Replace("%%", "?+")
                    Next
                Else
                    currentLine = lin.Trim("'").Split("+")
                End If

                ' Segments before the first LIN are skipped, and those after the last LIN, such as
                ' trailing summary segments, land in the last section; the row parsers pass over
                ' tags they do not handle.
                If currentLine(0) = "LIN" Then
                    ' A section is complete only when the next LIN arrives, so the collected
                    ' segments are parsed into a row here before a new list starts.
                    If isLineSection Then
                        Dim parsedRow = EdiRow.Create(supplierType)
                        parsedRow.Parse(lineSection)
                        ediRows.Add(parsedRow)
                    End If
                    isLineSection = True
                    lineSection = New List(Of String())
                End If

                If isLineSection Then
                    lineSection.Add(currentLine)
                End If

            Next

            ' The last section is never closed by a following LIN, so it is parsed here. With no
            ' LIN in the file there is no section and no row is added.
            If isLineSection Then
                Dim lastEdiRow = EdiRow.Create(supplierType)
                lastEdiRow.Parse(lineSection)
                ediRows.Add(lastEdiRow)
            End If
        End If

        Return ediRows
    End Function

    ''' <summary>
    ''' Same EDIFACT flow as the other handlers; this header takes its date from DTM qualifier 2
    ''' rather than 137.
    ''' </summary>
    Public Sub syncHandlerDahl()
        conn = New SqlClient.SqlConnection(dsn)
        conn.Open()
        Dim paramCustomerNumber = rs1("str_parameter1")
        Dim paramFolder = rs1("str_parameter2")
        Dim paramSupplierNumber As Integer = -1
        If (rs1("str_parameter3") <> "") Then
            paramSupplierNumber = Integer.Parse(rs1("str_parameter3"))
        End If

        Dim name As String = ResolveSupplierName(paramSupplierNumber, "Dhal")
        Dim files() = IO.Directory.GetFiles(paramFolder)
        For Each filename In files
            Try
                Dim header = New DhalEdiHeader
                If ValidateEdiFile(filename, paramCustomerNumber, name, header) Then
                    header.ArticleSupplierNumber = IIf(paramSupplierNumber < 0, Nothing, paramSupplierNumber)

                    Dim ediLines = ReadEdiLines(filename, EdiSupplier.Dhal)
                    header.Insert(conn)
                    header.InsertLines(conn, ediLines)
                    UpdatePrices(header.Id)
                    MoveFileToHistoryFolder(filename)
                End If
            Catch ex As Exception
                log("Error EDI syncHandlerDahl: " & ex.Message)
            End Try
        Next
        conn.Close()
    End Sub


    '##############################################################################################################################
    '   syncHandlerAhlsell
    '##############################################################################################################################

    Public Sub syncHandlerAhlsell()
        conn = New SqlClient.SqlConnection(dsn)
        conn.Open()
        Dim paramCustomerNumber = rs1("str_parameter1")
        Dim paramFolder = rs1("str_parameter2")
        Dim paramSupplierNumber As Integer = -1
        If (rs1("str_parameter3") <> "") Then
            paramSupplierNumber = Integer.Parse(rs1("str_parameter3"))
        End If
        ' The name is fixed here instead of being resolved, so str_parameter3 only sets the
        ' header's supplier number and the supplier check always looks for this literal.
        Dim name As String = "Ahlsell"
        Dim files() = IO.Directory.GetFiles(paramFolder)
        For Each filename In files
            Try
                Dim header = New AhlsellEdiHeader
                If ValidateEdiFile(filename, paramCustomerNumber, name, header) Then
                    header.ArticleSupplierNumber = IIf(paramSupplierNumber < 0, Nothing, paramSupplierNumber)
                    Dim ediLines = ReadEdiLines(filename, EdiSupplier.Ahlsell)
                    header.Insert(conn)
                    header.InsertLines(conn, ediLines)
                    UpdatePrices(header.Id)
                    MoveFileToHistoryFolder(filename)
                End If
            Catch ex As Exception
                log("Error EDI syncHandlerAhlsell: " & ex.Message)
            End Try
        Next
        conn.Close()
    End Sub

    '##############################################################################################################################
    '   ediImport - Helper Functions
    '##############################################################################################################################

    Public Class AhlsellEdiHeader : Inherits EdiHeader

        ''' <summary>
        ''' Fills the header from the segments before the first LIN: [Date] from DTM qualifier 137
        ''' in yyyyMMdd form, OurRef from the second colon component of a CTA OC element, OurMarking
        ''' from a non-empty RFF ON or CR value and OrderNumber from RFF VN. A later segment of the
        ''' same kind overwrites an earlier one.
        ''' </summary>
        Public Overrides Sub Parser(headerLines As List(Of String()))
            For Each segment In headerLines
                Select Case segment(0)
                    Case EDI.NAD.ToString
                        If segment(1) = "BY" Then
                        Else
                            Continue For
                        End If

                    Case EDI.DTM.ToString
                        Dim d As DateTime
                        ' And evaluates both sides, so a DTM whose first element has no colon
                        ' throws IndexOutOfRangeException and the whole file is logged and
                        ' skipped; a value that fails TryParseExact just leaves [Date] unchanged.
                        If segment(1).Split(":")(0) = "137" And DateTime.TryParseExact(segment(1).Split(":")(1), "yyyyMMdd", Nothing, Globalization.DateTimeStyles.None, d) Then
                            [Date] = d
                        End If

                    Case EDI.CTA.ToString
                        If segment(1) = "OC" Then
                            OurRef = segment(2).Split(":")(1)
                        End If

                    Case EDI.RFF.ToString
                        If segment(1).StartsWith("ON") Or segment(1).StartsWith("CR") Then
                            If Not segment(1).Split(":")(1) = "" Then
                                OurMarking = segment(1).Split(":")(1)
                            End If
                        End If
                        If segment(1).StartsWith("VN") Then
                            OrderNumber = segment(1).Split(":")(1)
                        End If

                End Select
            Next
        End Sub

        ''' <summary>
        ''' Splits only the first physical line on apostrophes, so the message must sit on one line;
        ''' the terminators are dropped, and the empty piece after the final apostrophe becomes an
        ''' empty segment that the parsers ignore.
        ''' </summary>
        Public Overrides Function PreProcessEdiFile(fileLines() As String) As String()
            Return fileLines(0).Split("'")
        End Function

        ''' <summary>
        ''' Matches NAD+SU when its fifth element contains the expected name, ignoring case; e.g.
        ''' NAD+SU+1::9++NAME X matches an expected name, while a segment with fewer than five
        ''' elements never matches.
        ''' </summary>
        Public Overrides Function SupplierNamePredicate(line As String, supplierNameTest As String) As Boolean
            Dim result As Boolean = False
            If Left(line, 3) = EDI.NAD.ToString() Then
                Dim parts = line.Split("+")
                If parts.Length >= 5 Then
                    If parts(1) = "SU" And parts(4).ToUpper.Contains(supplierNameTest.ToUpper) Then
                        result = True
                    End If
                End If
            End If
            Return result
        End Function

        ''' <summary>
        ''' Matches NAD+BY whose third element starts with the configured customer number;
        ''' StartsWith lets a trailing qualifier through, so NAD+BY+1234::9 matches 1234, and it
        ''' also matches a shorter configured number such as 12.
        ''' </summary>
        Public Overrides Function CustomerNumberPredicate(line As String, customerNumberTest As String) As Boolean
            Dim result As Boolean = False
            If Left(line, 3) = EDI.NAD.ToString() Then
                Dim parts = line.Split("+")
                If parts.Length >= 3 Then
                    If parts(1) = "BY" And parts(2).StartsWith(customerNumberTest) Then
                        result = True
                    End If
                End If
            End If
            Return result
        End Function

    End Class

    Public Class LindabEdiHeader : Inherits EdiHeader
        ''' <summary>
        ''' Same segment walk as the other EDIFACT parsers, but with DTM 137 in yyyyMMddHHmm form,
        ''' OurRef from RFF CO and OurMarking from RFF CR; CTA segments are not read.
        ''' </summary>
        Public Overrides Sub Parser(headerLines As List(Of String()))

            For Each segment In headerLines
                Select Case segment(0)
                    Case EDI.NAD.ToString
                        If segment(1) = "BY" Then
                        Else
                            Continue For
                        End If

                    Case EDI.DTM.ToString
                        Dim d As DateTime
                        ' A DTM 137 value with only a date part fails this twelve-digit format and
                        ' leaves [Date] at its default.
                        If segment(1).Split(":")(0) = "137" And DateTime.TryParseExact(segment(1).Split(":")(1), "yyyyMMddHHmm", Nothing, Globalization.DateTimeStyles.None, d) Then
                            [Date] = d
                        End If

                    Case EDI.RFF.ToString
                        If segment(1).StartsWith("CO") Then
                            OurRef = segment(1).Split(":")(1)
                        End If

                        If segment(1).StartsWith("CR") Then
                            OurMarking = segment(1).Split(":")(1)
                        End If

                        If segment(1).StartsWith("VN") Then
                            OrderNumber = segment(1).Split(":")(1)
                        End If

                End Select
            Next
        End Sub

        Public Overrides Function CustomerNumberPredicate(line As String, customerNumberTest As String) As Boolean
            Dim result As Boolean = False
            If Left(line, 3) = EDI.NAD.ToString() Then
                Dim parts = line.Split("+")
                If parts.Length >= 3 Then
                    If parts(1) = "BY" And parts(2).StartsWith(customerNumberTest) Then
                        result = True
                    End If
                End If
            End If
            Return result
        End Function

        ''' <summary>
        ''' Collects each run of non-apostrophe characters with its closing apostrophe from the
        ''' first line, e.g. AAA+1'BBB+2' gives AAA+1' and BBB+2'; text after the last apostrophe is
        ''' dropped, and the callers trim the terminators later.
        ''' </summary>
        Public Overrides Function PreProcessEdiFile(fileLines() As String) As String()
            Dim edicleaned As New List(Of String)

            Dim e As New Regex("[^']+'")

            Dim m1 As MatchCollection = e.Matches(fileLines(0))

            For Each m As Object In m1
                edicleaned.Add(m.Value)
            Next

            Return edicleaned.ToArray
        End Function

        Public Overrides Function SupplierNamePredicate(line As String, supplierNameTest As String) As Boolean
            Dim result As Boolean = False
            If Left(line, 3) = EDI.NAD.ToString() Then
                Dim parts = line.Split("+")
                If parts.Length >= 5 Then
                    If parts(1) = "SU" And parts(4).ToUpper.Contains(supplierNameTest.ToUpper) Then
                        result = True
                    End If
                End If
            End If
            Return result
        End Function
    End Class

    Public Class SelgaEdiHeader : Inherits EdiHeader
        ''' <summary>
        ''' Parses the single joined document and copies the text of the first element of each name
        ''' in the namespace. The string assigned to [Date] goes through Visual Basic's
        ''' string-to-date conversion, which throws on text it cannot read as a date and fails the
        ''' file.
        ''' </summary>
        Public Overrides Sub Parser(headerLines As List(Of String()))
            Dim xdoc = Xml.Linq.XDocument.Parse(headerLines.First.First)
            Dim ns As Xml.Linq.XNamespace = "www.freesourcing.se/response/ver60"

            [Date] = xdoc.Descendants(ns + "OrderCreatedDate").Value
            OurRef = xdoc.Descendants(ns + "SupplierReference").Value
            OurMarking = xdoc.Descendants(ns + "ProjectNo").Value
            OrderNumber = xdoc.Descendants(ns + "SupplierOrderNo").Value
        End Sub

        Public Overrides Function PreProcessEdiFile(fileLines() As String) As String()
            ' Joins all lines into one string so the predicates and the parser each see the whole
            ' document as a single entry.
            Return New String() {Join(fileLines, "")}
        End Function

        Public Overrides Function SupplierNamePredicate(line As String, supplierNameTest As String) As Boolean
            ' Always True, which leaves the customer number as the only check for this supplier.
            Return True
        End Function

        Public Overrides Function CustomerNumberPredicate(line As String, customerNumberTest As String) As Boolean
            ' Loads the entry as a document, which throws unless it is whole XML, and compares
            ' PurchaserIdentification with the configured customer number exactly, ignoring case.
            Dim xdoc = Xml.Linq.XDocument.Parse(line)
            Dim ns As Xml.Linq.XNamespace = "www.freesourcing.se/response/ver60"
            Dim val = xdoc.Descendants(ns + "PurchaserIdentification").Value
            Return String.Equals(customerNumberTest, val, StringComparison.CurrentCultureIgnoreCase)
        End Function
    End Class

    Public Class ElectroscandiaEdiHeader : Inherits EdiHeader
        Public Sub New()
            MyBase.New()
        End Sub


        ''' <summary>
        ''' Reads the first Header element of the document held in the first entry. A missing child
        ''' such as Order or Seller makes the indexer return Nothing and the next access throw, so
        ''' the file is logged and left in the folder.
        ''' </summary>
        Public Overrides Sub Parser(headerLines As List(Of String()))
            Dim xmlDoc = New Xml.XmlDocument
            Dim xmlLines = headerLines.First.First
            xmlDoc.LoadXml(xmlLines)
            Dim xheader = xmlDoc.GetElementsByTagName("Header")(0)
            Dim xrows = xmlDoc.GetElementsByTagName("OrderRows")

            ' The registration date text is converted to DateTime by Visual Basic's string
            ' conversion.
            [Date] = If(xheader("Order")("RegistrationDate").InnerText, "")
            OurRef = If(xheader("Seller")("Handler").InnerText, "")
            OurMarking = If(xheader("Buyer")("Reference").InnerText, "")
            OrderNumber = If(xheader("Order")("SellerOrderNumber").InnerText, "")
        End Sub

        Public Overrides Function PreProcessEdiFile(fileLines() As String) As String()
            ' Lines pass through unchanged, so each line is loaded as its own document by the
            ' predicates and only the first is used by the parser; the whole XML must therefore be
            ' on the first line.
            Return fileLines
        End Function

        ''' <summary>
        ''' Compares the first SellerID with the resolved supplier name, exactly but ignoring case;
        ''' without a SellerID element xnodes(0) is Nothing and the access throws.
        ''' </summary>
        Public Overrides Function SupplierNamePredicate(line As String, supplierNameTest As String) As Boolean
            Dim xmlDoc = New Xml.XmlDocument
            Dim xmlLines = line
            xmlDoc.LoadXml(xmlLines)
            Dim xnodes = xmlDoc.GetElementsByTagName("SellerID")
            Dim val = xnodes(0).InnerText
            Return String.Equals(supplierNameTest, val.ToString, StringComparison.CurrentCultureIgnoreCase)
        End Function

        ''' <summary>
        ''' Same exact, case-insensitive comparison for the first BuyerID against the configured
        ''' customer number.
        ''' </summary>
        Public Overrides Function CustomerNumberPredicate(line As String, customerNumberTest As String) As Boolean
            Dim xmlDoc = New Xml.XmlDocument
            Dim xmlLines = line
            xmlDoc.LoadXml(xmlLines)
            Dim xnodes = xmlDoc.GetElementsByTagName("BuyerID")
            Dim val = xnodes(0).InnerText
            Return String.Equals(customerNumberTest, val.ToString, StringComparison.CurrentCultureIgnoreCase)
        End Function
    End Class

    Public Class SolarEdiHeader : Inherits EdiHeader
        Public Sub New()
            MyBase.New()
        End Sub

        Public Overrides Function CustomerNumberPredicate(line As String, customerNumberTest As String) As Boolean
            Dim result As Boolean = False
            If Left(line, 3) = EDI.NAD.ToString() Then
                Dim parts = line.Split("+")
                If parts.Length >= 3 Then
                    If parts(1) = "BY" And parts(2).StartsWith(customerNumberTest) Then
                        result = True
                    End If
                End If
            End If
            Return result
        End Function

        ''' <summary>
        ''' Collects every CTA OC contact and joins them into OurRef, e.g. contacts X and Y give X,
        ''' Y, and none gives an empty string. OurMarking comes from RFF CR and OrderNumber from RFF
        ''' VN, the last one of each winning.
        ''' </summary>
        Public Overrides Sub Parser(headerLines As List(Of String()))
            Dim allReferences As New List(Of String)

            For Each segment In headerLines
                Select Case segment(0)
                    Case EDI.NAD.ToString
                        If segment(1) = "BY" Then
                        Else
                            Continue For
                        End If

                    Case EDI.DTM.ToString
                        Dim d As DateTime
                        If segment(1).Split(":")(0) = "137" And DateTime.TryParseExact(segment(1).Split(":")(1), "yyyyMMdd", Nothing, Globalization.DateTimeStyles.None, d) Then
                            [Date] = d
                        End If

                    Case EDI.CTA.ToString
                        If segment(1) = "OC" Then
                            allReferences.Add(segment(2).Split(":")(1))
                        End If

                    Case EDI.RFF.ToString
                        If segment(1).StartsWith("CR") Then
                            OurMarking = segment(1).Split(":")(1)
                        End If
                        If segment(1).StartsWith("VN") Then
                            OrderNumber = segment(1).Split(":")(1)
                        End If

                End Select
            Next

            OurRef = Join(allReferences.ToArray, ", ")
        End Sub

        ''' <summary>
        ''' One segment per physical line is expected, each trimmed of its apostrophe later.
        ''' </summary>
        Public Overrides Function PreProcessEdiFile(fileLines() As String) As String()
            Return fileLines
        End Function

        ''' <summary>
        ''' Unlike the other EDIFACT headers this one looks for the expected name in the third
        ''' element of NAD+SU and needs only three elements.
        ''' </summary>
        Public Overrides Function SupplierNamePredicate(line As String, supplierNameTest As String) As Boolean
            Dim result As Boolean = False
            If Left(line, 3) = EDI.NAD.ToString() Then
                Dim parts = line.Split("+")
                If parts.Length >= 3 Then
                    If parts(1) = "SU" And parts(2).ToUpper.Contains(supplierNameTest.ToUpper) Then
                        result = True
                    End If
                End If
            End If
            Return result
        End Function
    End Class

    Public Class OnninenEdiHeader : Inherits EdiHeader
        Public Overrides Function CustomerNumberPredicate(line As String, customerNumberTest As String) As Boolean
            Dim result As Boolean = False
            If Left(line, 3) = EDI.NAD.ToString() Then
                Dim parts = line.Split("+")
                If parts.Length >= 3 Then
                    If parts(1) = "BY" And parts(2).StartsWith(customerNumberTest) Then
                        result = True
                    End If
                End If
            End If
            Return result
        End Function
        ''' <summary>
        ''' Joins all CTA OC contacts into OurRef as the other joining parser does; OurMarking comes
        ''' from RFF ON and OrderNumber from RFF VN.
        ''' </summary>
        Public Overrides Sub Parser(headerLines As List(Of String()))
            Dim allReferences As New List(Of String)
            For Each segment In headerLines
                Select Case segment(0)
                    Case EDI.NAD.ToString
                        If segment(1) = "BY" Then
                        Else
                            Continue For
                        End If
                    Case EDI.DTM.ToString
                        Dim d As DateTime


                        If segment(1).Split(":")(0) = "137" And DateTime.TryParseExact(segment(1).Split(":")(1), "yyyyMMdd", Nothing, Globalization.DateTimeStyles.None, d) Then
                            [Date] = d
                        End If
                    Case EDI.CTA.ToString
                        If segment(1) = "OC" Then
                            allReferences.Add(segment(2).Split(":")(1))
                        End If
                    Case EDI.RFF.ToString
                        If segment(1).StartsWith("ON") Then
                            OurMarking = segment(1).Split(":")(1)
                        End If
                        If segment(1).StartsWith("VN") Then
                            OrderNumber = segment(1).Split(":")(1)
                        End If
                End Select
            Next
            OurRef = Join(allReferences.ToArray, ", ")
        End Sub

        ''' <summary>
        ''' Same regex segmentation of the first physical line as the other regex-based header: one
        ''' match per apostrophe-terminated segment.
        ''' </summary>
        Public Overrides Function PreProcessEdiFile(fileLines() As String) As String()
            Dim edicleaned As New List(Of String)

            Dim e As New Regex("[^']+'")

            Dim m1 As MatchCollection = e.Matches(fileLines(0))

            For Each m As Object In m1
                edicleaned.Add(m.Value)
            Next

            Return edicleaned.ToArray
        End Function

        Public Overrides Function SupplierNamePredicate(line As String, supplierNameTest As String) As Boolean
            Dim result As Boolean = False
            If Left(line, 3) = EDI.NAD.ToString() Then
                Dim parts = line.Split("+")
                If parts.Length >= 5 Then
                    If parts(1) = "SU" And parts(4).ToUpper.Contains(supplierNameTest.ToUpper) Then
                        result = True
                    End If
                End If
            End If
            Return result
        End Function

    End Class

    Public Class DhalEdiHeader : Inherits EdiHeader
        ''' <summary>
        ''' Takes [Date] from DTM qualifier 2 in yyyyMMdd form and fills OurRef from a single CTA OC
        ''' contact, OurMarking from RFF CR and OrderNumber from RFF VN.
        ''' </summary>
        Public Overrides Sub Parser(headerLines As List(Of String()))
            For Each segment In headerLines
                Select Case segment(0)
                    Case EDI.NAD.ToString
                        If segment(1) = "BY" Then
                        Else
                            Continue For
                        End If

                    Case EDI.DTM.ToString
                        Dim d As DateTime

                        If segment(1).Split(":")(0) = "2" And DateTime.TryParseExact(segment(1).Split(":")(1), "yyyyMMdd", Nothing, Globalization.DateTimeStyles.None, d) Then
                            [Date] = d
                        End If

                    Case EDI.CTA.ToString
                        If segment(1) = "OC" Then
                            OurRef = segment(2).Split(":")(1)
                        End If

                    Case EDI.RFF.ToString
                        If segment(1).StartsWith("CR") Then
                            OurMarking = segment(1).Split(":")(1)
                        End If

                        If segment(1).StartsWith("VN") Then
                            OrderNumber = segment(1).Split(":")(1)
                        End If

                End Select
            Next
        End Sub

        ''' <summary>
        ''' One segment per physical line is expected.
        ''' </summary>
        Public Overrides Function PreProcessEdiFile(fileLines() As String) As String()
            Return fileLines
        End Function


        Public Overrides Function SupplierNamePredicate(line As String, supplierNameTest As String) As Boolean
            Dim result As Boolean = False
            If Left(line, 3) = EDI.NAD.ToString() Then
                Dim parts = line.Split("+")
                If parts.Length >= 5 Then
                    If parts(1) = "SU" And parts(4).ToUpper.Contains(supplierNameTest.ToUpper) Then
                        result = True
                    End If
                End If
            End If
            Return result
        End Function

        Public Overrides Function CustomerNumberPredicate(line As String, customerNumberTest As String) As Boolean
            Dim result As Boolean = False
            If Left(line, 3) = EDI.NAD.ToString() Then
                Dim parts = line.Split("+")
                If parts.Length >= 3 Then
                    If parts(1) = "BY" And parts(2).StartsWith(customerNumberTest) Then
                        result = True
                    End If
                End If
            End If
            Return result
        End Function
    End Class

    Public Class CopiaxEdiHeader : Inherits EdiHeader
        Public Overrides Sub Parser(headerLines As List(Of String()))
            For Each segment In headerLines
                Select Case segment(0)
                    Case EDI.NAD.ToString
                        If segment(1) = "BY" Then
                        Else
                            Continue For
                        End If

                    Case EDI.DTM.ToString
                        Dim d As DateTime
                        If segment(1).Split(":")(0) = "137" And DateTime.TryParseExact(segment(1).Split(":")(1), "yyyyMMdd", Nothing, Globalization.DateTimeStyles.None, d) Then
                            [Date] = d
                        End If

                    Case EDI.CTA.ToString
                        If segment(1) = "OC" Then
                            OurRef = segment(2).Split(":")(1)
                        End If

                    Case EDI.RFF.ToString
                        ' AndAlso reads the value only when the qualifier starts with ON or AEP,
                        ' and an empty value is skipped so a later non-empty one can still set
                        ' OurMarking; a matching qualifier with no colon throws.
                        If (segment(1).StartsWith("ON") Or segment(1).StartsWith("AEP")) AndAlso segment(1).Split(":")(1) <> "" Then
                            OurMarking = segment(1).Split(":")(1)
                        End If

                        If segment(1).StartsWith("VN") Then
                            OrderNumber = segment(1).Split(":")(1)
                        End If

                End Select
            Next
        End Sub


        Public Overrides Function PreProcessEdiFile(fileLines() As String) As String()
            Return fileLines
        End Function

        Public Overrides Function SupplierNamePredicate(line As String, supplierNameTest As String) As Boolean
            Dim result As Boolean = False
            If Left(line, 3) = EDI.NAD.ToString() Then
                Dim parts = line.Split("+")
                If parts.Length >= 5 Then
                    If parts(1) = "SU" And parts(4).ToUpper.Contains(supplierNameTest.ToUpper) Then
                        result = True
                    End If
                End If
            End If
            Return result
        End Function

        Public Overrides Function CustomerNumberPredicate(line As String, customerNumberTest As String) As Boolean
            Dim result As Boolean = False
            If Left(line, 3) = EDI.NAD.ToString() Then
                Dim parts = line.Split("+")
                If parts.Length >= 3 Then
                    If parts(1) = "BY" And parts(2).StartsWith(customerNumberTest) Then
                        result = True
                    End If
                End If
            End If
            Return result
        End Function
    End Class

    Public Class CopiaxEdiRow : Inherits EdiRow
        ''' <summary>
        ''' Reads one LIN section: article number from PIA qualifier 5, description from IMD F,
        ''' quantity and unit from QTY 21 and buy price from PRI AAA. Qty and Pricebuy are Double
        ''' fields, so the strings assigned to them are converted by Visual Basic using the current
        ''' culture, and text that does not convert fails the file.
        ''' </summary>
        Public Overrides Sub Parser(rowLines As List(Of String()))
            For Each segment In rowLines
                Select Case segment(0)
                    Case EDI.PIA.ToString
                        If segment(1) = "5" Then
                            ArtNo = segment(2).Split(":")(0)
                        End If

                    Case EDI.IMD.ToString
                        If segment(1) = "F" Then
                            ' e.g. IMD+F++:::Cable gives {IMD, F, , :::Cable}, and splitting the
                            ' last element on colons puts Cable at index 3; an element with fewer
                            ' components throws.
                            Description = segment(3).Split(":")(3)
                        End If

                    Case EDI.QTY.ToString
                        If segment(1).StartsWith("21") Then     ' beställt antal =21; ordered, backorder =113
                            Qty = Trim(segment(1).Split(":")(1))
                            Unit = Trim(segment(1).Split(":")(2))
                        End If

                    Case EDI.PRI.ToString
                        If segment(1).StartsWith("AAA") Then
                            ' The decimal point becomes a comma before the conversion, so 12.50
                            ' arrives as 12,50, which reads as twelve and a half under a culture
                            ' that uses the comma as its decimal separator.
                            Pricebuy = Replace(Trim(segment(1).Split(":")(1)), ".", ",")
                        End If

                End Select
            Next
        End Sub

        Public Overrides Sub Parser(rowLines As Xml.XmlNode)
        End Sub
    End Class

    Public Class LindabEdiRow : Inherits EdiRow
        ''' <summary>
        ''' Same layout as the other EDIFACT row parsers but with PIA qualifier 1, QTY 113 and an
        ''' optional fifth IMD component appended to the description.
        ''' </summary>
        Public Overrides Sub Parser(rowLines As List(Of String()))
            For Each segment In rowLines
                Select Case segment(0)
                    Case EDI.PIA.ToString
                        If segment(1) = "1" Then
                            ArtNo = segment(2).Split(":")(0)
                        End If

                    Case EDI.IMD.ToString
                        If segment(1) = "F" Then
                            Description = segment(3).Split(":")(3)
                            ' e.g. :::Part A:Part B gives the description Part A Part B; an empty
                            ' fifth component still adds a trailing space.
                            If segment(3).Split(":").Length > 4 Then
                                Description += " " & segment(3).Split(":")(4)
                            End If
                        End If

                    Case EDI.QTY.ToString
                        If segment(1).StartsWith("113") Then     ' beställt antal =21; ordered, backorder =113
                            Qty = Replace(Trim(segment(1).Split(":")(1)), ".", ",")
                            Unit = Trim(segment(1).Split(":")(2))
                        End If

                    Case EDI.PRI.ToString
                        If segment(1).StartsWith("AAA") Then
                            Pricebuy = Replace(Trim(segment(1).Split(":")(1)), ".", ",")
                        End If

                End Select
            Next
        End Sub

        Public Overrides Sub Parser(rowLines As Xml.XmlNode)
        End Sub

    End Class

    Public Class SelgaEdiRow : Inherits EdiRow
        Public Overrides Sub Parser(rowLines As List(Of String()))
        End Sub

        ''' <summary>
        ''' Reads direct child elements by name; a missing one makes the indexer return Nothing and
        ''' InnerText throw, which fails the whole file.
        ''' </summary>
        Public Overrides Sub Parser(row As Xml.XmlNode)
            ArtNo = row("ArticleNo").InnerText
            Description = row("ArticleName").InnerText
            ' Decimal points become commas before the Double conversion, as in the EDIFACT row
            ' parsers.
            Pricebuy = Replace(row("NetPrice").InnerText, ".", ",")
            Qty = Replace(row("Quantity").InnerText, ".", ",")
            Unit = row("QuantityMeasurement").InnerText
        End Sub
    End Class

    Public Class ElektroskandiaEdiRow : Inherits EdiRow
        Public Overrides Sub Parser(rowLines As List(Of String()))
        End Sub

        ''' <summary>
        ''' The indexer returns the first child of each name, so only the first Quantity inside
        ''' DeliveryPlan is read.
        ''' </summary>
        Public Overrides Sub Parser(row As Xml.XmlNode)
            ArtNo = row("SellerArticleNumber").InnerText
            Description = row("SellerArticleDescription").InnerText
            Pricebuy = Replace(row("Price").InnerText, ".", ",")
            Qty = Replace(row("DeliveryPlan")("Quantity").InnerText, ".", ",")
            Unit = row("UnitCode").InnerText
        End Sub
    End Class

    Public Class DhalEdiRow : Inherits EdiRow
        ''' <summary>
        ''' Same layout as the other PIA 5 row parsers, but the quantity comes from QTY 113 and is
        ''' assigned without replacing its decimal point.
        ''' </summary>
        Public Overrides Sub Parser(rowLines As List(Of String()))
            For Each segment In rowLines
                Select Case segment(0)
                    Case EDI.PIA.ToString
                        If segment(1) = "5" Then
                            ArtNo = segment(2).Split(":")(0)
                        End If

                    Case EDI.IMD.ToString
                        If segment(1) = "F" Then
                            Description = segment(3).Split(":")(3)
                        End If

                    Case EDI.QTY.ToString
                        If segment(1).StartsWith("113") Then
                            Qty = Trim(segment(1).Split(":")(1))
                            Unit = Trim(segment(1).Split(":")(2))
                        End If

                    Case EDI.PRI.ToString
                        If segment(1).StartsWith("AAA") Then
                            Pricebuy = Replace(Trim(segment(1).Split(":")(1)), ".", ",")
                        End If

                End Select
            Next
        End Sub


        Public Overrides Sub Parser(rowLines As Xml.XmlNode)
        End Sub
    End Class

    Public Class AhlsellEdiRow : Inherits EdiRow
        ''' <summary>
        ''' Uses PIA 5, IMD F, QTY 21 and PRI AAA; StartsWith also accepts longer qualifiers that
        ''' begin with 21, and a later matching QTY overwrites an earlier one.
        ''' </summary>
        Public Overrides Sub Parser(rowLines As List(Of String()))
            For Each segment In rowLines
                Select Case segment(0)
                    Case EDI.PIA.ToString
                        If segment(1) = "5" Then
                            ArtNo = segment(2).Split(":")(0)
                        End If

                    Case EDI.IMD.ToString
                        If segment(1) = "F" Then
                            Description = segment(3).Split(":")(3)
                        End If

                    Case EDI.QTY.ToString
                        If segment(1).StartsWith("21") Then     'LEVERERADE MÄNGDEN (21)
                            Qty = Trim(segment(1).Split(":")(1))
                            Unit = Trim(segment(1).Split(":")(2))
                        End If

                    Case EDI.PRI.ToString
                        If segment(1).StartsWith("AAA") Then
                            Pricebuy = Replace(Trim(segment(1).Split(":")(1)), ".", ",")
                        End If

                End Select
            Next
        End Sub
        Public Overrides Sub Parser(rowLines As Xml.XmlNode)
        End Sub
    End Class

    Public Class SolarEdiRow : Inherits EdiRow
        ''' <summary>
        ''' Checks element and component counts before every index, so short or truncated segments
        ''' are passed over instead of throwing; the qualifiers are PIA 5, IMD F, QTY 21 and PRI
        ''' AAA.
        ''' </summary>
        Public Overrides Sub Parser(rowLines As List(Of String()))
            For Each segment In rowLines
                Select Case segment(0)
                    Case EDI.PIA.ToString
                        If segment.Length > 2 Then
                            If segment(1) = "5" Then
                                ArtNo = segment(2).Split(":")(0)
                            End If
                        End If

                    Case EDI.IMD.ToString
                        If segment.Length > 3 Then
                            If segment(1) = "F" Then
                                Description = segment(3).Split(":")(3)
                            End If
                        End If

                    Case EDI.QTY.ToString
                        If segment.Length > 1 Then
                            If segment(1).StartsWith("21") Then     ' beställt antal =21;
                                Dim parts = segment(1).Split(":")
                                If parts.Length > 1 Then
                                    Qty = Trim(parts(1))
                                End If
                                If parts.Length > 2 Then
                                    Unit = Trim(parts(2))
                                End If
                            End If
                        End If

                    Case EDI.PRI.ToString
                        If segment.Length > 1 Then
                            If segment(1).StartsWith("AAA") Then
                                Dim parts = segment(1).Split(":")
                                If parts.Length > 1 Then
                                    Pricebuy = Replace(Trim(parts(1)), ".", ",")
                                End If
                            End If
                        End If

                End Select
            Next
        End Sub
        Public Overrides Sub Parser(rowLines As Xml.XmlNode)
        End Sub
    End Class

    Public Class OnninenEdiRow : Inherits EdiRow
        ''' <summary>
        ''' Same guarded parsing as the other guarded row parser, with the quantity's decimal point
        ''' also turned into a comma before conversion.
        ''' </summary>
        Public Overrides Sub Parser(rowLines As List(Of String()))
            For Each segment In rowLines
                Select Case segment(0)
                    Case EDI.PIA.ToString
                        If segment.Length > 2 Then
                            If segment(1) = "5" Then
                                ArtNo = segment(2).Split(":")(0)
                            End If
                        End If
                    Case EDI.IMD.ToString
                        If segment.Length > 3 Then
                            If segment(1) = "F" Then
                                Description = segment(3).Split(":")(3)
                            End If
                        End If
                    Case EDI.QTY.ToString
                        If segment.Length > 1 Then
                            If segment(1).StartsWith("21") Then     ' beställt antal =21;
                                Dim parts = segment(1).Split(":")
                                If parts.Length > 1 Then
                                    Qty = Trim(parts(1)).Replace(".", ",")
                                End If
                                If parts.Length > 2 Then
                                    Unit = Trim(parts(2))
                                End If
                            End If
                        End If
                    Case EDI.PRI.ToString
                        If segment.Length > 1 Then
                            If segment(1).StartsWith("AAA") Then
                                Dim parts = segment(1).Split(":")
                                If parts.Length > 1 Then
                                    Pricebuy = Replace(Trim(parts(1)), ".", ",")
                                End If
                            End If
                        End If

                End Select
            Next
        End Sub

        Public Overrides Sub Parser(rowLines As Xml.XmlNode)
        End Sub
    End Class


    Public Class LundagrossitenEdiHeader: Inherits EdiHeader

        Public Sub New()
            MyBase.New()
        End Sub
        
        ''' <summary>
        ''' Reads the children of the first Huvud element from the joined document; a missing child
        ''' throws and fails the file, and the date text goes through Visual Basic's string-to-date
        ''' conversion.
        ''' </summary>
        Public Overrides Sub Parser(headerLines As List(Of String()))
            Dim xmlDoc = New Xml.XmlDocument
            Dim xmlLines = headerLines.First.First
            xmlDoc.LoadXml(xmlLines)
            Dim xheader = xmlDoc.GetElementsByTagName("Huvud")(0)
            Dim xrows = xmlDoc.GetElementsByTagName("OrderRader")

            [Date] = If(xheader("MeddelandeHuvud")("MeddelandeDatum").InnerText, "")
            OurRef = If(xheader("Saljare")("SaljKontakt").InnerText, "")
            OurMarking = If(xheader("Orderinfo")("Marke").InnerText, "")
            OrderNumber = If(xheader("Orderinfo")("SaljareOrderNummer").InnerText, "")
        End Sub

        Public Overrides Function PreProcessEdiFile(fileLines() As String) As String()
            ' Joins the lines into a single entry so the predicates and parser see the whole
            ' document.
            Return New String() {Join(fileLines, "")}
        End Function


        Public Overrides Function SupplierNamePredicate(line As String, supplierNameTest As String) As Boolean
            Dim xmlDoc = New Xml.XmlDocument
            Dim xmlLines = line
            xmlDoc.LoadXml(xmlLines)
            ' SaljareID must equal the resolved supplier name, ignoring case; without that element
            ' the access throws.
            Dim xnodes = xmlDoc.GetElementsByTagName("SaljareID")
            Dim val = xnodes(0).InnerText
            Return String.Equals(supplierNameTest, val.ToString, StringComparison.CurrentCultureIgnoreCase)
        End Function

        Public Overrides Function CustomerNumberPredicate(line As String, customerNumberTest As String) As Boolean
            Dim xmlDoc = New Xml.XmlDocument
            Dim xmlLines = line
            xmlDoc.LoadXml(xmlLines)
            ' Kundnummer must equal the configured customer number, ignoring case.
            Dim xnodes = xmlDoc.GetElementsByTagName("Kundnummer")
            Dim val = xnodes(0).InnerText
            Return String.Equals(customerNumberTest, val.ToString, StringComparison.CurrentCultureIgnoreCase)
        End Function
    End Class

    Public Class LundagrossitenEdiRow : Inherits EdiRow
        Sub New()
            MyBase.new()
        End Sub
        
      
        Public Overrides Sub Parser(rowLines As List(Of String()))
        End Sub

        Public Overrides Sub Parser(row As Xml.XmlNode)
            ArtNo = row("SaljareArtikelnr").InnerText
            Description = row("SaljareArtikelText").InnerText
            Pricebuy = Replace(row("Pris").InnerText, ".", ",")
            ' Antal is assigned as it stands, without the comma replacement the price gets, so its
            ' conversion to Double follows the current culture.
            Qty = row("Antal").InnerText
            Unit = row("Forpackning").InnerText
        End Sub
    End Class

    Public Class BeijerByggmaterialEdiHeader: Inherits EdiHeader

        Public Sub New()
            MyBase.New()
        End Sub
        
        ''' <summary>
        ''' Reads the children of the first OrdrspHeader element; DocumentDate must be exactly eight
        ''' digits in yyyyMMdd form or ParseExact throws and the file is skipped.
        ''' </summary>
        Public Overrides Sub Parser(headerLines As List(Of String()))
            Dim xmlDoc = New Xml.XmlDocument
            Dim xmlLines = headerLines.First.First
            xmlDoc.LoadXml(xmlLines)
            Dim xheader = xmlDoc.GetElementsByTagName("OrdrspHeader")(0)
            Dim xrows = xmlDoc.GetElementsByTagName("OrdrspLine")

            [Date] = Date.ParseExact(If(xheader("DocumentDate").InnerText, ""), "yyyyMMdd", System.Threading.Thread.CurrentThread.CurrentCulture)
            OurRef = If(xheader("SupplierNeB")("SuppliersContact")("Name").InnerText, "")
            
            OurMarking = If(xheader("ReferenceToDocument")("OrderNumber").InnerText, "")
            ' An empty order-number reference falls back to ProjectNumber, so the marking that
            ' Insert searches for a workorder or project can come from either element.
            If String.IsNullOrEmpty(OurMarking) Then
                OurMarking = If(xheader("ReferenceToDocument")("ProjectNumber").InnerText, "")
            End If
            
            OrderNumber = If(xheader("OrderResponseNumber").InnerText, "")
        End Sub

        Public Overrides Function PreProcessEdiFile(fileLines() As String) As String()
            Return New String() {Join(fileLines, "")}
        End Function


        ''' <summary>
        ''' Walks SupplierNeB, AddressNeB and PartyName of the first SupplierNeB; any missing level
        ''' throws, and the party name must equal the resolved supplier name, ignoring case.
        ''' </summary>
        Public Overrides Function SupplierNamePredicate(line As String, supplierNameTest As String) As Boolean
            Dim xmlDoc = New Xml.XmlDocument
            Dim xmlLines = line
            xmlDoc.LoadXml(xmlLines)
            Dim xnodes = xmlDoc.GetElementsByTagName("SupplierNeB")
            Dim val = xnodes(0).Item("AddressNeB").Item("PartyName").InnerText
            Return String.Equals(supplierNameTest, val.ToString, StringComparison.CurrentCultureIgnoreCase)
        End Function

        ''' <summary>
        ''' The customer number is the PartyIdentifier under the buyer's address, matched exactly
        ''' and ignoring case.
        ''' </summary>
        Public Overrides Function CustomerNumberPredicate(line As String, customerNumberTest As String) As Boolean
            Dim xmlDoc = New Xml.XmlDocument
            Dim xmlLines = line
            xmlDoc.LoadXml(xmlLines)
            Dim xnodes = xmlDoc.GetElementsByTagName("BuyerNeB")
            Dim val = xnodes(0).Item("AddressNeB").Item("PartyIdentifier").InnerText
            Return String.Equals(customerNumberTest, val.ToString, StringComparison.CurrentCultureIgnoreCase)
        End Function
    End Class

    Public Class BeijerByggmaterialEdiRow : Inherits EdiRow
        Sub New()
            MyBase.new()
        End Sub
        
      
        Public Overrides Sub Parser(rowLines As List(Of String()))
        End Sub

        ''' <summary>
        ''' Each value sits two or three levels deep and a missing level throws; price and quantity
        ''' get commas for decimal points before their Double conversion.
        ''' </summary>
        Public Overrides Sub Parser(row As Xml.XmlNode)
            ArtNo = row("ArticleIdentifiers")("SuppliersArticleNumber").InnerText
            Description = row("ArticleIdentifiers")("ArticleDescription").InnerText
            Pricebuy = Replace(row("PriceNeb")("PriceAmount").InnerText, ".", ",")
            Qty = Replace(row("Quantities")("OrderedQuantityNeB")("OrderedQuantity").InnerText, ".", ",")
            Unit = row("Quantities")("OrderedQuantityNeB")("MeasureUnitNeBType").InnerText
        End Sub
    End Class

    Public MustInherit Class EdiHeader
        ''' <summary>
        ''' Set by Insert from the new row's identity and read by InsertLines and UpdatePrices; 0
        ''' until Insert has run.
        ''' </summary>
        Public Id As Integer


        ''' <summary>
        ''' Taken from rs1 int_company at construction, so headers must be created while rs1 is the
        ''' record of the resource being imported.
        ''' </summary>
        Public Company As String = ""
        Public Suppliername As String = ""
        ''' <summary>
        ''' 0 when no supplier number is configured, from the Nothing assigned by the handlers.
        ''' </summary>
        Public ArticleSupplierNumber As Integer
        ''' <summary>
        ''' Stays at DateTime's default value when the parser finds no usable date.
        ''' </summary>
        Public [Date] As DateTime
        Public OurRef As String = ""
        Public OurMarking As String = ""
        Public OrderNumber As String = ""
        Public Created As DateTime
        Public CustomerNumber As String = ""
        ''' <summary>
        ''' Status and Preinvoice go into the insert as 0; WorkorderId and the three project levels
        ''' are filled by Insert from OurMarking.
        ''' </summary>
        Public Status As Integer = 0
        Public WorkorderId As Integer = 0
        Public Project0 As Integer = 0
        Public Project1 As Integer = 0
        Public Project2 As Integer = 0
        Public Preinvoice As Integer = 0

        ''' <summary>
        ''' Each subclass supplies the four steps used by ValidateEdiFile and ReadEdiLines:
        ''' segmenting the file, the two checks and the field parser.
        ''' </summary>
        MustOverride Sub Parser(headerLines As List(Of String()))
        MustOverride Function PreProcessEdiFile(fileLines() As String) As String()
        MustOverride Function SupplierNamePredicate(line As String, supplierNameTest As String) As Boolean
        MustOverride Function CustomerNumberPredicate(line As String, customerNumberTest As String) As Boolean

        ''' <summary>
        ''' Reads rs1, so creating any header, including the one ReadEdiLines creates only for
        ''' preprocessing, needs rs1 on a record with int_company.
        ''' </summary>
        Public Sub New()
            Company = rs1("int_company")
            Created = Now()
        End Sub

        ''' <summary>
        ''' Calls the overridable Parser from the base constructor, which runs before the subclass's
        ''' own field initialisers and constructor body.
        ''' </summary>
        Public Sub New(headerLines As List(Of String()))
            Company = rs1("int_company")
            Created = Now()
            Parser(headerLines)
        End Sub

        ''' <summary>
        ''' Maps each EdiSupplier member to its header class; a value outside the enum returns
        ''' Nothing, and ReadEdiLines would then throw at its first call on it.
        ''' </summary>
        Public Shared Function Create(supplierType As EdiSupplier) As EdiHeader
            Dim obj As EdiHeader = Nothing
            Select Case supplierType
                Case EdiSupplier.Ahlsell
                    obj = New AhlsellEdiHeader
                Case EdiSupplier.Dhal
                    obj = New DhalEdiHeader
                Case EdiSupplier.Solar
                    obj = New SolarEdiHeader
                Case EdiSupplier.Elektroskandia
                    obj = New ElectroscandiaEdiHeader
                Case EdiSupplier.Lindab
                    obj = New LindabEdiHeader
                Case EdiSupplier.Selga
                    obj = New SelgaEdiHeader
                Case EdiSupplier.Copiax
                    obj = New CopiaxEdiHeader
                Case EdiSupplier.Lundagrossiten
                    obj = New LundagrossitenEdiHeader
                Case EdiSupplier.BeijerByggmaterial
                    obj = New BeijerByggmaterialEdiHeader
                Case EdiSupplier.Onninen
                    obj = New OnninenEdiHeader
                Case EdiSupplier.Bevego
                    obj = New BevegoEdiHeader
                Case Else

            End Select
            Return obj
        End Function

        Public Sub Parse(headerLines As List(Of String()))
            Parser(headerLines)
        End Sub


        ''' <summary>
        ''' Derives a workorder or project from OurMarking, then inserts the edinote row and stores
        ''' its new identity in Id. A failed lookup is only logged, so the note is still inserted
        ''' with whatever workorder and project values were set before the failure.
        ''' </summary>
        Public Sub Insert(ByRef sqlConnection As SqlClient.SqlConnection)

            Try
                Dim project As String = ""
                ' Splitting on every non-digit leaves only digit runs and empty pieces, e.g. AO
                ' 1234/5 gives empty pieces followed by 1234 and 5; FirstOrDefault takes the first
                ' piece isWorkorder accepts, or Nothing.
                Dim workorder = Regex.Split(OurMarking, "[^\d]").FirstOrDefault(Function(x) isWorkorder(x))
                If IsNothing(workorder) Then
                    ' Without a workorder the first piece isProject accepts is taken, and
                    ' getProjectSegments splits it into the three project levels.
                    project = Regex.Split(OurMarking, "[^\d]").FirstOrDefault(Function(x) isProject(x))

                    If Not IsNothing(project) Then
                        Project0 = getProjectSegments(project, 0)
                        Project1 = getProjectSegments(project, 1)
                        Project2 = getProjectSegments(project, 2)
                    End If
                Else
                    Using context = New JalraTor.Models.MelroroContext(dsn)
                        ' Workorders with status 4 or 5 are excluded; with no match wo is Nothing,
                        ' the next line throws, and the catch logs it with WorkorderId and the
                        ' project levels still 0.
                        Dim wo = context.workorderview.FirstOrDefault(Function(w) w.id = workorder And (w.int_status <> 4 And w.int_status <> 5))
                        WorkorderId = wo.id
                        Project0 = wo.int_project0
                        Project1 = wo.int_project1
                        Project2 = wo.int_project2
                    End Using
                End If
            Catch ex As Exception
                log($"Error searching for workorder/project {ex.Message} - {ex.InnerException?.Message}")
            End Try

            Dim sql As String
            ' SCOPE_IDENTITY returns the identity created by this insert in the same scope;
            ' ExecuteScalar gives it as a decimal, converted to Integer when assigned to Id.
            sql = "insert into edinote (int_company, str_suppliername, int_supplier, time_date, str_reference, str_ordermarking, str_ordernumber, time_created, int_status, int_workorder, int_project0, int_project1, int_project2, str_project, int_preinvoice, time_modified) values (@int_company, @str_suppliername, @int_supplier, @time_date, @str_reference, @str_ordermarking, @str_ordernumber, @time_created, @int_status, @int_workorder, @int_project0, @int_project1, @int_project2, @str_project, @int_preinvoice, @time_modified); select SCOPE_IDENTITY()"
            Dim command As New SqlClient.SqlCommand(sql, sqlConnection)
            command.Parameters.AddWithValue("@int_company", Company)
            command.Parameters.AddWithValue("@str_suppliername", Suppliername)
            command.Parameters.AddWithValue("@int_supplier", ArticleSupplierNumber)
            command.Parameters.AddWithValue("@time_date", [Date])
            command.Parameters.AddWithValue("@str_reference", OurRef)
            command.Parameters.AddWithValue("@str_ordermarking", OurMarking)
            command.Parameters.AddWithValue("@str_ordernumber", OrderNumber)
            command.Parameters.AddWithValue("@time_created", Now())
            command.Parameters.AddWithValue("@int_status", Status)
            command.Parameters.AddWithValue("@int_workorder", WorkorderId)
            command.Parameters.AddWithValue("@int_project0", Project0)
            command.Parameters.AddWithValue("@int_project1", Project1)
            command.Parameters.AddWithValue("@int_project2", Project2)
            ' str_project is built from the three levels found above, so it is empty or zero-based
            ' exactly as getProjectString makes it from 0 values when nothing was found.
            command.Parameters.AddWithValue("@str_project", getProjectString(Project0, Project1, Project2))
            command.Parameters.AddWithValue("@int_preinvoice", Preinvoice)
            command.Parameters.AddWithValue("@time_modified", Now())

            Id = command.ExecuteScalar()
        End Sub

        ''' <summary>
        ''' Inserts the lines under this inserted edinote. A line that fails to go in takes the edinote
        ''' and its earlier lines with it, so the file, which stays in its folder, is imported once later.
        ''' </summary>
        Public Sub InsertLines(ByRef sqlConnection As SqlClient.SqlConnection, lines As IEnumerable(Of EdiRow))
            Try
                For Each line In lines
                    ' Each line takes the new note's Id as its parent, so the header's Insert must
                    ' have run first.
                    line.Head = Id
                    line.Insert(sqlConnection)
                Next
            Catch
                ' Lines are deleted before the note itself; Throw then rethrows the original
                ' exception so the handler's catch logs this file.
                Dim command As New SqlClient.SqlCommand("delete from edinote_line where int_edinote = @id; delete from edinote where id = @id", sqlConnection)
                command.Parameters.AddWithValue("@id", Id)
                command.ExecuteNonQuery()
                Throw
            End Try
        End Sub
    End Class

    Public MustInherit Class EdiRow
        Public Id As Integer
        ''' <summary>
        ''' Parent edinote Id, set by EdiHeader.InsertLines just before each Insert.
        ''' </summary>
        Public Head As Integer
        Public ArtNo As String = ""
        Public Description As String = ""
        ''' <summary>
        ''' Qty and Pricebuy are Double, so strings assigned by the parsers are converted with the
        ''' current culture; text that does not convert throws and fails the file.
        ''' </summary>
        Public Qty As Double = 0
        Public Unit As String = ""
        Public Pricebuy As Double = 0
        Public Exclude As Integer = 0
        ''' <summary>
        ''' Written as defaults on every inserted line: Exclude 0, Nocost 1, Discount 0,
        ''' Summaryextra 0 and Price 0.
        ''' </summary>
        Public Nocost As Integer = 1
        Public Discount As Double = 0
        Public Summaryextra As Integer = 0
        Public Price As Double = 0
        ''' <summary>
        ''' Copied from Qty in Insert, so a new line's invoice quantity starts equal to its parsed
        ''' quantity.
        ''' </summary>
        Public Invoicequantity As Double = 0
        Public Created As DateTime
        Public Modified As DateTime

        ''' <summary>
        ''' Every row class defined in this module implements both overloads and leaves the one for
        ''' the other file format empty.
        ''' </summary>
        MustOverride Sub Parser(rowLines As List(Of String()))
        MustOverride Sub Parser(rowLines As Xml.XmlNode)

        ''' <summary>
        ''' Maps each EdiSupplier member to its row class; a value outside the enum returns Nothing,
        ''' and the first Parse call on it throws.
        ''' </summary>
        Public Shared Function Create(type As EdiSupplier) As EdiRow
            Dim row As EdiRow = Nothing
            Select Case type
                Case EdiSupplier.Ahlsell
                    row = New AhlsellEdiRow
                Case EdiSupplier.Dhal
                    row = New DhalEdiRow
                Case EdiSupplier.Solar
                    row = New SolarEdiRow()
                Case EdiSupplier.Elektroskandia
                    row = New ElektroskandiaEdiRow
                Case EdiSupplier.Lindab
                    row = New LindabEdiRow
                Case EdiSupplier.Selga
                    row = New SelgaEdiRow
                Case EdiSupplier.Copiax
                    row = New CopiaxEdiRow
                Case EdiSupplier.Lundagrossiten
                    row = New LundagrossitenEdiRow
                Case EdiSupplier.BeijerByggmaterial
                    row = New BeijerByggmaterialEdiRow
                Case EdiSupplier.Onninen
                    row = New OnninenEdiRow
                Case EdiSupplier.Bevego
                    row = New BevegoEdiRow
                Case Else
            End Select
            Return row
        End Function

        Public Sub New()
            Created = Now()
            Modified = Now()
        End Sub

        ''' <summary>
        ''' Calls the overridable Parser from the base constructor, before the subclass's own
        ''' initialisation has run.
        ''' </summary>
        Public Sub New(rowLines As List(Of String()))
            Created = Now()
            Modified = Now()
            Parser(rowLines)
        End Sub

        Public Sub Parse(rowLines As List(Of String()))
            Parser(rowLines)
        End Sub


        Public Sub Parse(row As Xml.XmlNode)
            Parser(row)
        End Sub


        ''' <summary>
        ''' Inserts one edinote_line under Head on the given open connection and stores the new
        ''' identity in Id.
        ''' </summary>
        Public Sub Insert(ByRef sqlConnection As SqlClient.SqlConnection)
            Invoicequantity = Qty
            Dim sql As String
            sql =     "insert into edinote_line (int_edinote, str_article_no, str_name, dec_quantity, dec_pricebuy, str_unit, int_exclude, int_nocost, dec_discount, int_summaryextra, dec_price, dec_invoicequantity, time_created, time_modified) values (@int_edinote, @str_article_no, @str_name, @dec_quantity, @dec_pricebuy, @str_unit, @int_exclude, @int_nocost, @dec_discount, @int_summaryextra, @dec_price, @dec_invoicequantity, @time_created, @time_modified); select scope_identity();"

            Dim command As New SqlClient.SqlCommand(sql, sqlConnection)

            command.Parameters.AddWithValue("@int_edinote", Head)
            command.Parameters.AddWithValue("@str_article_no", ArtNo)
            command.Parameters.AddWithValue("@str_name", Description)
            command.Parameters.AddWithValue("@dec_quantity", Qty)
            command.Parameters.AddWithValue("@dec_pricebuy", Pricebuy)
            command.Parameters.AddWithValue("@str_unit", Unit)
            command.Parameters.AddWithValue("@int_exclude", Exclude)
            command.Parameters.AddWithValue("@int_nocost", Nocost)
            command.Parameters.AddWithValue("@dec_discount", Discount)
            command.Parameters.AddWithValue("@int_summaryextra", Summaryextra)
            command.Parameters.AddWithValue("@dec_price", Price)
            command.Parameters.AddWithValue("@dec_invoicequantity", Invoicequantity)
            command.Parameters.AddWithValue("@time_created", Created)
            command.Parameters.AddWithValue("@time_modified", Modified)
            Id = command.ExecuteScalar()
        End Sub
    End Class


    ''' <summary>
    ''' Looks up the int_no of the article_supplier value whose name equals supplierName; with no
    ''' match ExecuteScalar returns Nothing, which becomes 0. Uses its own connection, so the module
    ''' conn is left as it was.
    ''' </summary>
    Public Function ResolveArticleSupplierNumber(supplierName As String) As Integer
        Dim cmdText As String = "select int_no from object_value where str_name = @str_name and int_property = (select id from object_property where str_name = 'article_supplier')"
        Dim articleSupplierNumber As Integer
        Using sqlConn As New SqlClient.SqlConnection(dsn)
            If sqlConn.State <> ConnectionState.Open Then
                sqlConn.Open()
            End If

            Dim sqlCmd As New SqlClient.SqlCommand(cmdText, sqlConn)
            sqlCmd.Parameters.AddWithValue("@str_name", supplierName)
            articleSupplierNumber = sqlCmd.ExecuteScalar

            sqlConn.Close()
        End Using

        Return articleSupplierNumber

    End Function

    ''' <summary>
    ''' Finds an article_supplier value whose str_parameter contains key=value, the form
    ''' AddArticleSupplier writes when it joins its parameters with ampersands. The match is a
    ''' substring, so key cust and value 42 give the pattern %cust=42% and also match cust=420; with
    ''' top 1 and no ordering, which of several matches comes back is left to the database, and no
    ''' match gives 0.
    ''' </summary>
    Public Function ResolveArticleSupplierNumber(parameterKey As String, parameterValue As String) As Integer
        Dim parameterIdentifier = $"{parameterKey}={parameterValue}"
        Dim cmdText = "select top 1 int_no from object_value where str_parameter like @str_parameter and int_property = (select id from object_property where str_name = 'article_supplier')"
        Dim articleSupplierNumber As Integer
        Using sqlConn As New SqlClient.SqlConnection(dsn)
            If sqlConn.State <> ConnectionState.Open Then
                sqlConn.Open()
            End If

            Dim sqlCmd As New SqlClient.SqlCommand(cmdText, sqlConn)
            sqlCmd.Parameters.AddWithValue("@str_parameter", $"%{parameterIdentifier}%")
            articleSupplierNumber = sqlCmd.ExecuteScalar

            sqlConn.Close()
        End Using

        Return articleSupplierNumber
    End Function

    ''' <summary>
    ''' Uses the module conn, which must already be open, as the handlers ensure before calling.
    ''' </summary>
    Public Function ResolveSupplierName(articleSupplierNumber As Integer, defaultName As String) As String
        Return ResolveSupplierName(conn, articleSupplierNumber, defaultName)
    End Function

    ''' <summary>
    ''' A negative number returns the default without a query. Otherwise the union returns the
    ''' stored name, or the default when no value with that int_no exists, so ExecuteScalar always
    ''' gets a row; e.g. number 7 with no stored value gives the default name.
    ''' </summary>
    Public Function ResolveSupplierName(sqlConnection As SqlClient.SqlConnection, articleSupplierNumber As Integer, defaultName As String) As String

        Dim supplierName As String
        If articleSupplierNumber < 0 Then
            supplierName = defaultName
        Else
            Dim query1 = "select str_name from object_value where int_no = @int_no and int_property = (select id from object_property where str_name = 'article_supplier')"
            Dim query2 = " union all select @default where not exists (" + query1 + ")"
            Dim cmdText As String = query1 + query2
            Dim cmd As New SqlClient.SqlCommand(cmdText, sqlConnection)
            cmd.Parameters.AddWithValue("@int_no", articleSupplierNumber)
            cmd.Parameters.AddWithValue("@default", defaultName)

            supplierName = cmd.ExecuteScalar
        End If

        Return supplierName
    End Function


    ''' <summary>
    ''' Moves the file into a history subfolder of its own folder, creating the folder when needed,
    ''' and appends a new GUID to the base name so files with the same name can all be kept; e.g.
    ''' dir\a.edi becomes dir\history\a followed by the GUID and .edi.
    ''' </summary>
    Public Function MoveFileToHistoryFolder(filename As String) As Boolean
        Dim revisedFilename
        Dim result As Boolean
        Dim fullfilename As String = Path.GetFullPath(filename)
        Dim historyFolder = Path.Combine(Path.GetDirectoryName(filename), "history")
        revisedFilename = Path.Combine(historyFolder, Path.GetFileNameWithoutExtension(filename) & Guid.NewGuid.ToString & Path.GetExtension(filename))
        If Not Directory.Exists(historyFolder) Then
            Directory.CreateDirectory(historyFolder)
        End If
        If System.IO.File.Exists(revisedFilename) Then
            System.IO.File.Delete(revisedFilename)
        End If
        System.IO.File.Move(fullfilename, revisedFilename)
        Return result
    End Function

    ''' <summary>
    ''' Reads all lines of the given file when rs1 has a non-empty str_parameter2, and otherwise
    ''' returns an empty list without touching the file.
    ''' </summary>
    Private Function GetFileDiscountLines(discountFile) As List(Of String)
        Dim fileDiscountLines As New List(Of String)

        If rs1("str_parameter2") <> "" Then
            fileDiscountLines = IO.File.ReadAllLines(discountFile, System.Text.Encoding.Default).ToList
        End If

        Return fileDiscountLines
    End Function

    ''' <summary>
    ''' Reads all lines of the given file when rs1 has a non-empty str_parameter1, and otherwise
    ''' returns an empty list.
    ''' </summary>
    Private Function GetFileEdiLines(priceFile) As List(Of String)
        Dim fileEdiLines As New List(Of String)

        If rs1("str_parameter1") <> "" Then
            fileEdiLines = IO.File.ReadAllLines(priceFile, System.Text.Encoding.Default).ToList
        End If

        Return fileEdiLines
    End Function

    ''' <summary>
    ''' Looks up an article by its prefixed number and supplier and returns its id. conn must be
    ''' closed on entry, since Open on an open connection throws; that exception is logged and the
    ''' incoming articleId and articleExists come back unchanged. conn is left open on return.
    ''' </summary>
    Private Function GetArticleId(artnr As String, articleNumberPrefix As String, articleSupplierValue As Object, articleId As Integer, ByRef articleExists As Boolean) As Integer
        Try
            Dim sql As String = "select id from article where str_no = @str_no and int_supplier = @int_supplier"
            conn.Open()
            Dim articleidcommand As New SqlClient.SqlCommand(sql, conn)
            articleidcommand.Parameters.AddWithValue("@str_no", articleNumberPrefix & artnr)
            articleidcommand.Parameters.AddWithValue("@int_supplier", articleSupplierValue)
            articleId = articleidcommand.ExecuteScalar
            ' Comparing an Integer with Nothing compares it with 0, so articleExists is True for
            ' any non-zero id, and a missing article, for which ExecuteScalar gives Nothing,
            ' yields 0 and False.
            articleExists = Not (articleId = Nothing)
        Catch ex As Exception
            log("search article")
        End Try

        Return articleId
    End Function


    ''' <summary>
    ''' Inserts a new article on conn, which must already be open. unitcash must already hold enhet,
    ''' as AddUnitToCash fills it; a missing unit raises KeyNotFoundException, which is logged, and
    ''' no article is added.
    ''' </summary>
    Private Sub AddArticle(utpris As Double, artnr As String, unitcash As Dictionary(Of String, String), enhet As String, articleNumberPrefix As String, articleSupplierValue As Object, benamning As String, inpris As Double, ean As String)
        Dim sql As String

        Try
            sql = "insert into article (str_no, str_name, int_unit, dec_pricebuy, dec_price, str_badge, int_producttype, time_created, int_deleted, int_type, int_category, int_flags, int_supplier) values (@str_no, @str_name, @int_unit, @dec_pricebuy, @dec_price, @str_badge, @int_producttype, @time_created, @int_deleted, @int_type, @int_category, @int_flags, @int_supplier)"
            Dim articlecommand As New SqlClient.SqlCommand(sql, conn)
            articlecommand.Parameters.AddWithValue("@str_no", toSQLstr(articleNumberPrefix & artnr))
            articlecommand.Parameters.AddWithValue("@str_name", benamning)
            articlecommand.Parameters.AddWithValue("@int_unit", toSQLint(unitcash(enhet)))
            articlecommand.Parameters.AddWithValue("@dec_pricebuy", toSQLdec(inpris))
            articlecommand.Parameters.AddWithValue("@dec_price", toSQLdec(utpris))
            articlecommand.Parameters.AddWithValue("@str_badge", ean)
            articlecommand.Parameters.AddWithValue("@int_producttype", 2)
            articlecommand.Parameters.AddWithValue("@time_created", Now)
            articlecommand.Parameters.AddWithValue("@int_deleted", 0)
            articlecommand.Parameters.AddWithValue("@int_type", default_article_type)
            articlecommand.Parameters.AddWithValue("@int_category", default_article_category)
            articlecommand.Parameters.AddWithValue("@int_flags", 0)
            articlecommand.Parameters.AddWithValue("@int_supplier", articleSupplierValue)
            articlecommand.ExecuteNonQuery()
        Catch ex As Exception
            log("insert article")
        End Try
    End Sub


    ''' <summary>
    ''' Overwrites name, unit, prices, badge and modification time of one article on the open conn;
    ''' the same unitcash rule applies, and any failure is only logged.
    ''' </summary>
    Private Sub UpdateArticle(utpris As Double, unitcash As Dictionary(Of String, String), enhet As String, articleId As Integer, benamning As String, inpris As Double, ean As String)
        Dim sql As String

        Try
            sql = "update article set str_name = @str_name, " +
            " int_unit = @int_unit, " +
            " dec_pricebuy = @dec_pricebuy, " +
            " dec_price = @dec_price, " +
            " str_badge = @str_badge," +
            " time_modified = @time_modified" +
            " where id = @id"

            Dim articlecommand As New SqlClient.SqlCommand(sql, conn)
            articlecommand.Parameters.AddWithValue("@str_name", benamning)
            articlecommand.Parameters.AddWithValue("@int_unit", toSQLint(unitcash(enhet)))
            articlecommand.Parameters.AddWithValue("@dec_pricebuy", toSQLdec(inpris))
            articlecommand.Parameters.AddWithValue("@dec_price", toSQLdec(utpris))
            articlecommand.Parameters.AddWithValue("@str_badge", ean)
            articlecommand.Parameters.AddWithValue("@time_modified", Now)
            articlecommand.Parameters.AddWithValue("@id", articleId)
            articlecommand.ExecuteNonQuery()
        Catch ex As Exception
            log("update article")
        End Try
    End Sub

    ''' <summary>
    ''' Caches in unitcash the int_no of the unit named enhet under the given property, creating the
    ''' unit when no value has that name. Opens and closes conn itself, so conn must be closed on
    ''' entry.
    ''' </summary>
    Private Sub AddUnitToCash(unitcash As Dictionary(Of String, String), enhet As String, articleUnitPropperty As Object)
        Dim sql As String

        Try


            sql = "select top 1 int_no from object_value where int_property = @int_property and str_name = @str_name"
            conn.Open()

            Dim unitcmd As New SqlClient.SqlCommand(sql, conn)
            unitcmd.Parameters.AddWithValue("@int_property", toSQLint(articleUnitPropperty))
            unitcmd.Parameters.AddWithValue("@str_name", enhet)
            Dim unit = unitcmd.ExecuteScalar
            conn.Close()

            If unit Is Nothing Then

                'bygg upp eventuella nya enhetsushåll'
                ' nytt objekt lagras i objektet objekt, värde 1:1

                conn.Open()
                ' int_no is computed inside the insert as one more than the highest for the
                ' property, e.g. 8 when the highest is 7 and 1 when there is none. SELECT
                ' @@IDENTITY FROM object_value returns the new identity once per table row, and
                ' ExecuteScalar takes the first.
                sql = "insert into object_value (int_property, int_no, str_name, str_cssclass, int_sort, str_parameter, str_access, time_created, str_icon, str_xmldata) values (@int_property, (select isnull(max(int_no), 0) + 1 as int_no from object_value where int_property = @int_property), @str_name, @str_cssclass, @int_sort, @str_parameter, @str_access, @time_created, @str_icon, @str_xmldata); SELECT @@IDENTITY FROM object_value"
                Dim unitcommand As New SqlClient.SqlCommand(sql, conn)
                unitcommand.Parameters.AddWithValue("@int_property", toSQLint(articleUnitPropperty))
                unitcommand.Parameters.AddWithValue("@str_name", enhet)
                unitcommand.Parameters.AddWithValue("@str_cssclass", "")
                unitcommand.Parameters.AddWithValue("@int_sort", 0)
                unitcommand.Parameters.AddWithValue("@str_parameter", "")
                unitcommand.Parameters.AddWithValue("@str_access", "")
                unitcommand.Parameters.AddWithValue("@time_created", Now)
                unitcommand.Parameters.AddWithValue("@str_icon", "")
                unitcommand.Parameters.AddWithValue("@str_xmldata", "")

                Dim id As Integer = unitcommand.ExecuteScalar
                ' Reads back the int_no that the insert computed, found by the new row's id.
                unitcash(enhet) = New SqlClient.SqlCommand("select int_no from object_value where id = " & id, conn).ExecuteScalar
                conn.Close()
            Else
                unitcash(enhet) = unit
            End If

        Catch ex As Exception
            log("unit")
        End Try
    End Sub

    ''' <summary>
    ''' Needs conn open on entry and closes it before returning. Creates the supplier when no name
    ''' matches it exactly. Returns the int_no as an
    ''' Integer boxed in Object.
    ''' </summary>
    Public Function GetArticleSupplierValue(articleSupplierProperty As Object, articleSupplierName As String) As Object
        Dim sql As String

        sql = "select int_no from object_value where str_name = @str_name and int_property = @int_property"

        Dim command As New SqlClient.SqlCommand(sql, conn)
        command.Parameters.AddWithValue("@str_name", articleSupplierName)
        command.Parameters.AddWithValue("@int_property", articleSupplierProperty)
        Dim articleSupplierValue = command.ExecuteScalar
        If articleSupplierValue Is Nothing Then
            ' Same numbering and identity read-back as the unit insert in AddUnitToCash.
            sql = "insert into object_value (int_property, int_no, str_name, str_cssclass, int_sort, str_parameter, str_access, time_created, str_icon, str_xmldata) values (@int_property, (select isnull(max(int_no), 0) + 1 as int_no from object_value where int_property = @int_property), @str_name, @str_cssclass, @int_sort, @str_parameter, @str_access, @time_created, @str_icon, @str_xmldata); SELECT @@IDENTITY FROM object_value"
            Dim articleSupplierCommand As New SqlClient.SqlCommand(sql, conn)
            articleSupplierCommand.Parameters.AddWithValue("@int_property", toSQLint(articleSupplierProperty))
            articleSupplierCommand.Parameters.AddWithValue("@str_name", articleSupplierName)
            articleSupplierCommand.Parameters.AddWithValue("@str_cssclass", "")
            articleSupplierCommand.Parameters.AddWithValue("@int_sort", 0)
            articleSupplierCommand.Parameters.AddWithValue("@str_parameter", "")
            articleSupplierCommand.Parameters.AddWithValue("@str_access", "")
            articleSupplierCommand.Parameters.AddWithValue("@time_created", Now)
            articleSupplierCommand.Parameters.AddWithValue("@str_icon", "")
            articleSupplierCommand.Parameters.AddWithValue("@str_xmldata", "")

            Dim id As Integer = articleSupplierCommand.ExecuteScalar
            articleSupplierValue = New SqlClient.SqlCommand("select int_no from object_value where id = " & id, conn).ExecuteScalar
        End If

        conn.Close()
        articleSupplierValue = CInt(articleSupplierValue)
        Return articleSupplierValue
    End Function

    ''' <summary>
    ''' Always inserts a new article_supplier value, even when the name already exists, and returns
    ''' its int_no. parameterArray entries are joined with ampersands into str_parameter, e.g. {a=1,
    ''' b=2} gives a=1&amp;b=2, which the key and value overload of ResolveArticleSupplierNumber can
    ''' then find. Uses its own connection.
    ''' </summary>
    Public Function AddArticleSupplier(supplierName As String, Optional parameterArray() As String = Nothing) As Integer
        Dim parameterValue = IIf(parameterArray Is Nothing, "", Join(parameterArray, "&"))
        Dim sql1 = "select id from object_property where str_name = 'article_supplier'"
        Dim propertyValueTypeId As Integer
        Using sqlConnection = New SqlClient.SqlConnection(dsn)
            sqlConnection.Open()

            Using getValueTypeCmd = New SqlClient.SqlCommand(sql1, sqlConnection)
                ' When no article_supplier property exists ExecuteScalar gives Nothing, stored
                ' here as 0.
                propertyValueTypeId = getValueTypeCmd.ExecuteScalar
            End Using

            Dim sql = "insert into object_value (int_property, int_no, str_name, str_cssclass, int_sort, str_parameter, str_access, time_created, str_icon, str_xmldata) values (@int_property, (select isnull(max(int_no), 0) + 1 as int_no from object_value where int_property = @int_property), @str_name, @str_cssclass, @int_sort, @str_parameter, @str_access, @time_created, @str_icon, @str_xmldata); SELECT @@IDENTITY FROM object_value"
            Dim articleSupplierCommand As New SqlClient.SqlCommand(sql, sqlConnection)
            articleSupplierCommand.Parameters.AddWithValue("@int_property", propertyValueTypeId)
            articleSupplierCommand.Parameters.AddWithValue("@str_name", supplierName)
            articleSupplierCommand.Parameters.AddWithValue("@str_cssclass", "")
            articleSupplierCommand.Parameters.AddWithValue("@int_sort", 0)
            articleSupplierCommand.Parameters.AddWithValue("@str_parameter", parameterValue)
            articleSupplierCommand.Parameters.AddWithValue("@str_access", "")
            articleSupplierCommand.Parameters.AddWithValue("@time_created", Now)
            articleSupplierCommand.Parameters.AddWithValue("@str_icon", "")
            articleSupplierCommand.Parameters.AddWithValue("@str_xmldata", "")

            ' The identity from SELECT @@IDENTITY is used to read back the int_no the insert
            ' computed, which is returned as the Integer result.
            Dim id = articleSupplierCommand.ExecuteScalar
            Dim nu = New SqlClient.SqlCommand("select int_no from object_value where id = " & id, sqlConnection).ExecuteScalar
            Return nu
        End Using
    End Function

    ''' <summary>
    ''' Asks the web application to update prices for one edinote by requesting
    ''' edinote_priceupdate.asp with the note id and system_hash; the response is closed without
    ''' being read. Errors are only logged, so the handler still goes on to move the file.
    ''' </summary>
    Public Sub UpdatePrices(int_edinote As Integer)
        Try
            Dim url As String = system_base_full_url + String.Format("edinote_priceupdate.asp?int_edinote={0}&hash=", int_edinote) + system_hash

            ' 300 seconds, passed to HttpRequest as 300000.
            Dim timeout = 300
            Dim resp = HttpRequest(url, timeout * 1000)
            Dim receiveStream As IO.Stream = resp.GetResponseStream()
            Dim readStream As New IO.StreamReader(receiveStream, System.Text.Encoding.UTF8)

            resp.Close()
            readStream.Close()
        Catch ex As Exception
            log($"Error on price update int_edinote = {int_edinote}, {ex.Message} - {ex.InnerException?.Message}")
        End Try
    End Sub

End Module
