' Imports supplier price lists into the article table. A dispatcher picks a handler from the
' resource type in the shared rs1 record. Each handler reads the price file named in rs1's
' parameters, and usually a discount file, and turns every row into a sale price, a buy price, a
' unit, a name and a badge before inserting or updating the article. The handlers share one flow:
' open the module-level conn, resolve the article_unit property and the supplier value, optionally
' ensure a supplier price list, then for each row cache the unit, look up the article by prefix
' plus number, and call AddArticle or UpdateArticle. Connection state passes by convention rather
' than by argument: GetArticleSupplierValue needs conn open and closes it, AddUnitToCash opens and
' closes it itself, GetArticleId opens it and leaves it open for the write, and the handler closes
' it after each row.
Imports System.Data.SqlClient
Imports iTextSharp.text.pdf
Imports iTextSharp.text
Imports System.Text
Imports Melroro.Csv
Imports AlvoRix
Imports AlvoRix.Price
Imports AlvoRix.Price.Ahlsell
Imports AlvoRix.Price.Elektroskandia
Imports AlvoRix.Price.Selga
Imports AlvoRix.Price.Solar
Imports AlvoRix.Price.Onninen
Imports AlvoRix.Price.Carpings
Imports Melroro.Json
Imports HtmlAgilityPack
Imports Microsoft.VisualBasic.FileIO
Imports Melroro.Xml
Imports AlvoRix.Common
Imports JalraTor
Imports System.IO
Imports Newtonsoft.Json
Imports OfficeOpenXml
Imports System.Security.Permissions
Imports Melroro.Also

''' <summary>
''' Members read rs1, conn and dsn as shared values. rs1 supplies each handler's file paths, prefix,
''' supplier name and flags, and its id keys the progress writes done through UpdateSyncTime and
''' UpdateSyncStatistics.
''' </summary>
Module MelroroPriceImport

	Public Sub processEntryAhlsell()

	End Sub

	''' <summary>
	''' Returns the next free int_no for the object property named propertyName: the largest
	''' existing int_no plus one, or 1 when the property has no values, e.g. values 3, 7 and 12 give
	''' 13. It opens and closes the connection it is given, so that connection must be closed on
	''' entry. A property name that matches nothing leaves the subquery null, matches no rows and
	''' also yields 1.
	''' </summary>
	Function NextObjectValueNumber(ByVal propertyName As String, ByRef conn As SqlConnection) As Integer
		conn.Open()
		Dim cmd As New SqlCommand("select isnull(max(int_no), 0) + 1 as int_no from object_value where int_property = (select id from object_property where str_name = @str_name)", conn)
		cmd.Parameters.AddWithValue("@str_name", propertyName)
		Dim result As Integer = cmd.ExecuteScalar
		conn.Close()
		Return result
	End Function
	Function ObjectPropertyValueNameExists(ByVal propertyName As String, ByVal propertyValueName As String, ByRef conn As SqlConnection) As Boolean

	End Function
	Function AddPropertyValue(ByVal propertyName As String, ByVal propertyValueName As String, ByRef conn As SqlConnection)
		conn.Open()
		conn.Close()
	End Function

	''' <summary>
	''' Dispatches one configured import to a handler by rs1("int_resourcetype"); a resource type
	''' with no Case does nothing. Every handler also reads its settings from rs1, so rs1 must
	''' already hold the row for this import when this is called.
	''' </summary>
	Sub syncHandlerPriceImport(ByVal syncConfig As JalraTor.external_sync_config)
		Select Case rs1("int_resourcetype")
			Case 139 ' Ahlsell
				syncHandlerAhlsell()
			Case 141 ' Elektroskandia
				syncHandlerElectroscandia()
			Case 142 ' Fagerhult
				syncHandlerFagerhult()
			Case 143 ' Malmbergs
				syncHandlerMalmbergs()
			Case 144 ' Selga
				syncHandlerSelga()
			Case 145 ' Solar
				syncHandlerSolar()
			Case 140 ' Copiax
				syncHandlerCopiax()
			Case 146 ' Dahl
				syncHandlerDahl()
			Case 152 ' Storel
				syncHandlerStorel()
			Case 171 ' Carpings
				syncHandlerCarpings()
			Case 172 ' Onninen
				syncHandlerOnninen()
			Case 176 ' Lundagrossisten
				syncHandlerLundagrossisten()
			Case 247 ' Beijer
				syncHandlerBeijer()
			Case 248 ' Bevego
				syncHandlerBevego()
		End Select
	End Sub
	''' <summary>
	''' Imports a semicolon-separated price file whose first line is a header and whose price
	''' columns hold whole numbers in hundredths. str_parameter1 is the file, str_parameter2 the
	''' article number prefix, str_parameter3 the supplier name, and str_parameter5 = "1" also
	''' maintains the imported price list. Bruttopris becomes the sale price, Nettopris the buy
	''' price and Rsk the article number, and the badge is written empty.
	''' </summary>
	Public Sub syncHandlerLundagrossisten()

		Dim unitcash As New Dictionary(Of String, String)

		Dim pricefile = rs1("str_parameter1")
		Dim articleNumberPrefix = Trim(rs1("str_parameter2"))
		Dim int_supplier = Trim(rs1("str_parameter3"))
		' An empty supplier name falls back to the fixed name, which GetArticleSupplierValue then
		' finds or creates as a supplier value.
		If int_supplier = "" Then
			int_supplier = "Lundagrossisten"
		End If
		' Each handler replaces the module-level conn with a fresh connection. It is opened here
		' only for the two property lookups and is closed again by GetArticleSupplierValue.
		conn = New Global.System.Data.SqlClient.SqlConnection(dsn)

		conn.Open()
		' Id of the article_unit property; AddUnitToCash uses it to find or create unit values.
		Dim articleUnitPropperty As Object = New SqlCommand("select top 1 id from object_property where str_name = 'article_unit'", conn).ExecuteScalar
		' The inner query runs first on the open connection; GetArticleSupplierValue then finds or
		' creates the supplier's int_no and closes conn.
		Dim articleSupplierValue As Object = GetArticleSupplierValue(New SqlCommand("select top 1 id from object_property where str_name = 'article_supplier'", conn).ExecuteScalar, int_supplier)

		' With str_parameter5 = "1" the supplier's price-list header row is ensured now, and
		' AddArticle and UpdateArticle later write each sale price into that list.
		If rs1("str_parameter5") = "1" Then
			insertPricelistIfNotExists(articleSupplierValue)
		End If

		Dim isEio = Price.Eio.EioParser.IsEioFile(pricefile)

		Dim importLines As Object = Nothing
		Dim total = 0

		If isEio Then
			Dim purchaseList = New Price.Eio.EioParser(pricefile).Parse()
			Dim arts = purchaseList.Where(Function(post) post.Posttype <> Eio.PostType.None)

			' Every line after the first is split on semicolons into eight fields. A line with
			' fewer fields or a non-integer price throws out of the handler, because nothing here
			' catches it.
			Dim lundalines = File.ReadAllLines(pricefile, Encoding.Default).ToList
			Dim nonEioLines = lundalines.Skip(1)
			Dim articles = nonEioLines.Select(
				Function(line)
					Dim fields = line.Split(New Char() {";"})


					' Prices arrive in hundredths, so "12345" becomes 123.45; VB's / on two
					' integers yields a Double, so the cents are kept.
					Dim article As New Price.Lundagrossisten.Article With {
						.Rsk = fields(0),
						.Artikelbenamning = fields(1),
						.Mangdpris = Integer.Parse(fields(2)) / 100,
						.Nettopris = Integer.Parse(fields(3)) / 100,
						.Bruttopris = Integer.Parse(fields(4)) / 100,
						.ForpEnh = fields(5),
						.Lundanr = fields(6),
						.ForpStl = fields(7)
					}

					Return article
				End Function).ToList

			importLines = articles

			' total counts every line of the file, the header included.
			total = lundalines.Count

		Else
			Dim lundalines = File.ReadAllLines(pricefile, Encoding.Default).ToList
			Dim nonEioLines = lundalines.Skip(1)
			Dim articles = nonEioLines.Select(
				Function(line)
					Dim fields = line.Split(New Char() {";"})


					Dim article As New Price.Lundagrossisten.Article With {
						.Rsk = fields(0),
						.Artikelbenamning = fields(1),
						.Mangdpris = Integer.Parse(fields(2)) / 100,
						.Nettopris = Integer.Parse(fields(3)) / 100,
						.Bruttopris = Integer.Parse(fields(4)) / 100,
						.ForpEnh = fields(5),
						.Lundanr = fields(6),
						.ForpStl = fields(7)
					}

					Return article
				End Function).ToList

			importLines = articles

			total = lundalines.Count
		End If

		Dim purchaseArt As String = ""

		Dim counter As Integer = 0
		' importLines is typed Object, so the members read from line are late-bound and resolved
		' on the Article objects at run time.
		For Each line In importLines

			' Unit ids are cached per unit name for the run. AddUnitToCash opens and closes conn
			' itself, so it must run before GetArticleId opens conn for the write.
			If Not unitcash.ContainsKey(line.ForpEnh) Then
				AddUnitToCash(unitcash, line.ForpEnh, articleUnitPropperty)
			End If

			Dim articleExists As Boolean
			Dim articleId As Integer
			' GetArticleId leaves conn open whether or not the article exists, so the add or
			' update below runs on it. The articleId argument is only a starting value; the
			' returned id replaces it.
			articleId = GetArticleId(line.Rsk, articleNumberPrefix, articleSupplierValue, articleId, articleExists)

			If articleExists Then
				' Existing articles get name, unit, both prices and badge overwritten; the article
				' number and supplier stay as they are.
				UpdateArticle(line.Bruttopris, unitcash, line.ForpEnh, articleId, line.Artikelbenamning, line.Nettopris, purchaseArt, articleSupplierValue, line.rsk)
			Else
				AddArticle(line.Bruttopris, line.Rsk, unitcash, line.ForpEnh, articleNumberPrefix, articleSupplierValue, line.Artikelbenamning, line.Nettopris, purchaseArt)
			End If

			' Closes the connection GetArticleId opened; the next row's AddUnitToCash has to open
			' it again and needs it closed.
			conn.Close()

			counter += 1

			' The sync time is stamped once per imported row, not once per run.
			UpdateSyncTime(rs1("id"))
		Next
		UpdateSyncStatistics(total, counter, rs1("id"))
	End Sub


	''' <summary>
	''' Imports a semicolon price file laid out as number; name; unit; discount group; price, with a
	''' separate semicolon discount file of group;value lines. str_parameter4 is the supplier name,
	''' and a str_parameter6 other than "0" strips leading zeros from article numbers. The buy price
	''' is the list price reduced by the group's value read as tenths of a percent.
	''' </summary>
	Private Sub syncHandlerStorel()

		Dim unitcash As New Dictionary(Of String, String)
		Dim articletypecash As New Dictionary(Of String, String)

		Dim pricefile = rs1("str_parameter1")
		Dim discountfile = rs1("str_parameter2")
		Dim articleNumberPrefix = Trim(rs1("str_parameter3"))
		Dim int_supplier = Trim(rs1("str_parameter4"))
		' Zero stripping turns "000123" into "123" before the prefix is added.
		Dim removeLeadingZeros = rs1("str_parameter6") <> "0"
		If int_supplier = "" Then
			int_supplier = "Storel"
		End If

		conn = New Global.System.Data.SqlClient.SqlConnection(dsn)

		conn.Open()
		Dim articleUnitPropperty As Object = New SqlCommand("select top 1 id from object_property where str_name = 'article_unit'", conn).ExecuteScalar
		Dim articleSupplierValue As Object = GetArticleSupplierValue(New SqlCommand("select top 1 id from object_property where str_name = 'article_supplier'", conn).ExecuteScalar, int_supplier)

		If rs1("str_parameter5") = "1" Then
			insertPricelistIfNotExists(articleSupplierValue)
		End If

		' Both files are read whole with Encoding.Default. Because of articletypecash, the
		' discount file is rescanned only once for each new group.
		Dim lines As List(Of String) = File.ReadAllLines(pricefile, Encoding.Default).ToList
		Dim linesdiscount As List(Of String) = File.ReadAllLines(discountfile, Encoding.Default).ToList


		Dim total As Integer = lines.Count
		Dim counter As Integer = 0

		For Each line In lines
			' The split happens before the blank-line check. Splitting an empty line yields a
			' single empty field, so it cannot fail, and the check below then skips the line.
			Dim fields() As String = line.Split(New Char() {";"})

			' Blank lines are still counted, so counter reaches total when nothing throws.
			If line = "" Then
				counter += 1
				Continue For
			End If

			' Fields 0 to 4 must all exist. The price in field 4 is parsed with Double.Parse under
			' the current culture outside the Try, so a short line or a bad price stops the
			' handler.
			Dim artnr = If(removeLeadingZeros, fields(0).TrimStart("0"c), fields(0))
			Dim benamning = fields(1)
			Dim enhet = fields(2)
			Dim ean = ""
			Dim price As Double = Double.Parse(fields(4))
			Dim discount As Double = 0
			Dim g = fields(3)

			Try
				' The first time a group appears, the whole discount file is scanned and the last
				' matching line wins. A group with no line is cached as "0", so it is never
				' scanned again.
				If Not articletypecash.ContainsKey(g) Then
					articletypecash(g) = ""
					For Each line2 In linesdiscount
						If Not line2 = "" Then

							Dim fields2() As String = line2.Split(New Char() {";"})

							If fields2.Length > 1 AndAlso fields2(0) = g Then
								articletypecash(g) = fields2(1)
							End If
						End If
					Next

					If articletypecash(g) = "" Then
						articletypecash(g) = "0"
					End If
				End If

				If price.Equals(0D) = False Then
					' The cached value is read as tenths of a percent: "250" gives 250/10/100 =
					' 0.25, so a price of 100 becomes a buy price of 75.00. With a zero price the
					' buy price stays 0.
					discount = Math.Round(price * (1 - (articletypecash(g) / 10 / 100)), 2)
				End If

			Catch ex As Exception
				' A non-numeric discount value lands here; the buy price then stays 0 for that row
				' and the row is still written.
				log("discountcash")
			End Try

			' Rows without an article number are counted but not written.
			If Not artnr = "" Then
				If Not unitcash.ContainsKey(enhet) Then
					AddUnitToCash(unitcash, enhet, articleUnitPropperty)
				End If

				Dim articleExists As Boolean
				Dim articleId As Integer
				articleId = GetArticleId(artnr, articleNumberPrefix, articleSupplierValue, articleId, articleExists)

				If articleExists Then
					UpdateArticle(price, unitcash, enhet, articleId, benamning, discount, ean, articleSupplierValue, artnr)
				Else
					AddArticle(price, artnr, unitcash, enhet, articleNumberPrefix, articleSupplierValue, benamning, discount, ean)
				End If

				conn.Close()
			End If
			counter = counter + 1
			UpdateSyncTime(rs1("id"))
		Next

		UpdateSyncStatistics(total, counter, rs1("id"))

	End Sub

	''' <summary>
	''' Imports a price list that is either an EIO file read through EioParser or the supplier's
	''' line format parsed by AhlsellArticle, and takes buy prices from a fixed-width discount file.
	''' The sale price is Utpris, and the buy price is Utpris reduced by the material class's
	''' four-digit value read as thousandths. Parameters follow the same order as the other two-file
	''' handlers: price file, discount file, prefix, supplier name, price-list flag.
	''' </summary>
	Public Sub syncHandlerAhlsell()

		Dim unitcash As New Dictionary(Of String, String)
		Dim articletypecash As New Dictionary(Of String, String)

		Dim pricefile = rs1("str_parameter1")
		Dim discountfile = rs1("str_parameter2")
		Dim articleNumberPrefix = Trim(rs1("str_parameter3"))
		Dim int_supplier = Trim(rs1("str_parameter4"))
		If int_supplier = "" Then
			int_supplier = "Ahlsell"
		End If

		conn = New Global.System.Data.SqlClient.SqlConnection(dsn)

		conn.Open()
		Dim articleUnitPropperty As Object = New SqlCommand("select top 1 id from object_property where str_name = 'article_unit'", conn).ExecuteScalar
		Dim articleSupplierValue As Object = GetArticleSupplierValue(New SqlCommand("select top 1 id from object_property where str_name = 'article_supplier'", conn).ExecuteScalar, int_supplier)

		If rs1("str_parameter5") = "1" Then
			insertPricelistIfNotExists(articleSupplierValue)
		End If

		Dim scandmatfile As New List(Of String)
		Dim articlesToBuy As New List(Of AhlsellArticle)

		' EioParser.IsEioFile decides the format from the file itself. Either branch leaves a list
		' of AhlsellArticle objects, so the loop below does not depend on the format.
		If Price.Eio.EioParser.IsEioFile(pricefile) Then

			Dim articles = New Price.Eio.EioParser(pricefile).GetArticleItterator(Price.Eio.VendorCode.Ahlsell)
			' Articles are pulled from the iterator one at a time. If parsing fails partway, the
			' error is logged and the articles read so far are still imported.
			Try
				Dim arts As List(Of Price.Eio.Article) = New List(Of Price.Eio.Article)
				For Each article In articles
					articlesToBuy.Add(New Price.Ahlsell.AhlsellArticle(article))
					arts.Add(article)
				Next
			Catch ex As Exception
				log($"Error on parsing eio price list {ex.Message} - {ex.StackTrace}")
			End Try
		Else
			Dim scandlines As String() = File.ReadAllLines(pricefile, Encoding.Default)
			' Blank lines are dropped before each remaining line is handed to the AhlsellArticle
			' constructor.
			articlesToBuy = scandlines.Where(Function(s) s <> "").Select(Function(s) New AhlsellArticle(s)).ToList()
		End If

		' Read directly rather than through GetFileDiscountLines, so the discount file must exist;
		' a missing file or an empty path makes ReadAllLines throw.
		scandmatfile = File.ReadAllLines(discountfile, Encoding.Default).ToList

		' Columns 19 to 24 of each discount line hold the material class. The trimmed classes are
		' joined with commas and logged once before the import starts.
		Dim materialClasses = String.Join(", ", scandmatfile.Select(Function(line) Mid(line, 19, 6).Trim).ToArray)

		log($"Discount materialklasser: {materialClasses}")

		Dim total As Integer = articlesToBuy.Count
		Dim counter As Integer = 0

		For Each line As AhlsellArticle In articlesToBuy

			Try

				' Material classes are trimmed on both sides of the comparison, so padding in
				' either file does not prevent a match.
				Dim materialclass = line.Materialklass.Trim

				If Not articletypecash.ContainsKey(materialclass) Then

					articletypecash(materialclass) = ""

					For Each line2 In scandmatfile
						If Not line2 = "" Then

							If Mid(line2, 19, 6).Trim = materialclass Then

								' Columns 25 to 28 hold the discount value; when several lines
								' match, the last one wins.
								articletypecash(materialclass) = Mid(line2, 25, 4)

							End If
						End If
					Next

					If articletypecash(materialclass) = "" Then
						articletypecash(materialclass) = "0"
					End If

				End If

				Dim price = line.Utpris

				If Not price.Equals(0D) Then
					' The four-digit value is read as thousandths: "0125" gives 0.125, so a Utpris
					' of 200 becomes an Inpris of 175.00. A zero Utpris keeps whatever Inpris the
					' article object already carries.
					line.Inpris = Math.Round(line.Utpris * (1 - (articletypecash(materialclass) / 1000)), 2)
				End If

			Catch ex As Exception
				' A failing lookup or conversion leaves Inpris as the article object set it, and
				' the row is still written.
				log($"discountcash")
			End Try

			If Not line.ArtNr = "" Then

				If Not unitcash.ContainsKey(line.Enhet) Then
					AddUnitToCash(unitcash, line.Enhet, articleUnitPropperty)
				End If

				Dim articleExists As Boolean
				Dim articleId As Integer
				articleId = GetArticleId(line.ArtNr, articleNumberPrefix, articleSupplierValue, articleId, articleExists)

				If articleExists Then
					UpdateArticle(line.Utpris, unitcash, line.Enhet, articleId, line.Benamning, line.Inpris, line.Ean, articleSupplierValue, line.ArtNr)
				Else
					AddArticle(line.Utpris, line.ArtNr, unitcash, line.Enhet, articleNumberPrefix, articleSupplierValue, line.Benamning, line.Inpris, line.Ean)
				End If

				conn.Close()

			End If

			counter = counter + 1
			UpdateSyncTime(rs1("id"))
		Next
		UpdateSyncStatistics(total, counter, rs1("id"))
	End Sub

	Private Function SplitArticles(ahlsellArticles As List(Of AhlsellArticle), int_supplier As String) As Dictionary(Of String, AhlsellArticle)
		Dim articles = New List(Of String)

		Dim artnrstr As String = String.Format("select str_no from article where str_no in ('${0}') and int_supplier = '${1}'", Join(ahlsellArticles.Select(Function(article) article.ArtNr).ToList.ToArray, "','"), int_supplier)

		Return Nothing
	End Function

	''' <summary>
	''' Follows the same EIO-or-line flow with ElektroskandiaArticle as the row type. Its
	''' fixed-width discount file holds the material class in columns 4 to 6 and a whole percentage
	''' in columns 10 to 14.
	''' </summary>
	Public Sub syncHandlerElectroscandia()

		Dim unitcash As New Dictionary(Of String, String)
		Dim articletypecash As New Dictionary(Of String, String)

		Dim pricefile = rs1("str_parameter1")
		Dim discountfile = rs1("str_parameter2")
		Dim articleNumberPrefix = Trim(rs1("str_parameter3"))
		Dim int_supplier = Trim(rs1("str_parameter4"))
		If int_supplier = "" Then
			int_supplier = "Electroscandia"
		End If

		conn = New Global.System.Data.SqlClient.SqlConnection(dsn)

		conn.Open()
		Dim articleUnitPropperty As Object = New SqlCommand("select top 1 id from object_property where str_name = 'article_unit'", conn).ExecuteScalar
		Dim articleSupplierValue As Object = GetArticleSupplierValue(New SqlCommand("select top 1 id from object_property where str_name = 'article_supplier'", conn).ExecuteScalar, int_supplier)

		If rs1("str_parameter5") = "1" Then
			insertPricelistIfNotExists(articleSupplierValue)
		End If

		Dim isEio = Price.Eio.EioParser.IsEioFile(pricefile)
		Dim scandmatfile As New List(Of String)
		Dim articlesToBuy As New List(Of ElektroskandiaArticle)

		If isEio Then
			Dim articles = New Price.Eio.EioParser(pricefile).GetArticleItterator(Price.Eio.VendorCode.ElektroskandiaThreeSevenTwo)
			Try
				Dim arts As List(Of Price.Eio.Article) = New List(Of Price.Eio.Article)
				For Each article In articles
					articlesToBuy.Add(New Price.Elektroskandia.ElektroskandiaArticle(article))
					arts.Add(article)
				Next
			Catch ex As Exception
				log($"Error on parsing eio price list {ex.Message} - {ex.StackTrace}")
			End Try
		Else
			' Non-EIO lines are not filtered, so every line, blank or not, is passed to the
			' ElektroskandiaArticle constructor.
			Dim scandlines = File.ReadAllLines(pricefile, Encoding.Default).ToList
			Dim scandlines2 As String() = File.ReadAllLines(pricefile, Encoding.Default)
			articlesToBuy = scandlines2.Select(Function(s) New ElektroskandiaArticle(s)).ToList
		End If

		scandmatfile = File.ReadAllLines(discountfile, Encoding.Default).ToList

		Dim total As Integer = articlesToBuy.Count
		Dim counter As Integer = 0

		For Each line As ElektroskandiaArticle In articlesToBuy
			' Progress is written before each row with the count done so far, and once more after
			' the loop.
			UpdateSyncStatistics(total, counter, rs1("id"))

			Try
				If Not articletypecash.ContainsKey(line.Materialklass) Then
					articletypecash(line.Materialklass) = ""
					For Each line2 In scandmatfile
						If Not line2 = "" Then
							' The comparison does not trim, so the three columns must equal
							' Materialklass exactly.
							If Mid(line2, 4, 3) = line.Materialklass Then
								' Dots become commas so that the implicit conversion to Double in
								' the next step reads "12.50" as 12.5 under a culture whose
								' decimal separator is a comma. As a whole percent, 12.5 turns a
								' Utpris of 100 into an Inpris of 87.50.
								articletypecash(line.Materialklass) = Replace(Mid(line2, 10, 5), ".", ",")
							End If
						End If
					Next

					If articletypecash(line.Materialklass) = "" Then
						articletypecash(line.Materialklass) = "0"
					End If

				End If

				If line.Utpris.Equals(0D) = False Then
					line.Inpris = Math.Round(line.Utpris * (1 - (articletypecash(line.Materialklass) / 100)), 2)
				End If

			Catch ex As Exception
				log("discountcash")
			End Try

			If Not line.ArtNr = "" Then

				If Not unitcash.ContainsKey(line.Enhet) Then
					AddUnitToCash(unitcash, line.Enhet, articleUnitPropperty)
				End If

				Dim articleExists As Boolean
				Dim articleId As Integer
				articleId = GetArticleId(line.ArtNr, articleNumberPrefix, articleSupplierValue, articleId, articleExists)

				If articleExists Then
					UpdateArticle(line.Utpris, unitcash, line.Enhet, articleId, line.Benamning, line.Inpris, line.Ean, articleSupplierValue, line.ArtNr)
				Else
					AddArticle(line.Utpris, line.ArtNr, unitcash, line.Enhet, articleNumberPrefix, articleSupplierValue, line.Benamning, line.Inpris, line.Ean)
				End If

				conn.Close()

			End If

			counter = counter + 1

			UpdateSyncTime(rs1("id"))

		Next
		UpdateSyncStatistics(total, counter, rs1("id"))

	End Sub

	''' <summary>
	''' Imports a fixed-width price file with a semicolon discount file of group;percent lines. No
	''' unit or EAN is read, so every article is written with the same unit entry and an empty
	''' badge.
	''' </summary>
	Public Sub syncHandlerFagerhult()

		Dim unitcash As New Dictionary(Of String, String)
		Dim articletypecash As New Dictionary(Of String, String)

		Dim pricefile = rs1("str_parameter1")
		Dim discountfile = rs1("str_parameter2")
		Dim articleNumberPrefix = Trim(rs1("str_parameter3"))
		Dim int_supplier = Trim(rs1("str_parameter4"))
		If int_supplier = "" Then
			int_supplier = "Fagerhult"
		End If

		conn = New Global.System.Data.SqlClient.SqlConnection(dsn)

		conn.Open()
		Dim articleUnitPropperty As Object = New SqlCommand("select top 1 id from object_property where str_name = 'article_unit'", conn).ExecuteScalar
		Dim articleSupplierValue As Object = GetArticleSupplierValue(New SqlCommand("select top 1 id from object_property where str_name = 'article_supplier'", conn).ExecuteScalar, int_supplier)

		If rs1("str_parameter5") = "1" Then
			insertPricelistIfNotExists(articleSupplierValue)
		End If

		Dim fagerhultlines As List(Of String) = File.ReadAllLines(pricefile, Encoding.Default).ToList
		Dim fagerhultlinesdiscount As List(Of String) = File.ReadAllLines(discountfile, Encoding.Default).ToList

		Dim total As Integer = fagerhultlines.Count
		Dim counter As Integer = 0

		For Each line In fagerhultlines

			' Progress is written before each line with the count done so far.
			UpdateSyncStatistics(total, counter, rs1("id"))

			' Blank lines are skipped without being counted, so counter ends below total when the
			' file has blank lines.
			If Not line = "" Then


				' Columns: 4 to 5 discount group, 6 to 13 article number, 14 to 19 extension, 20
				' to 44 name, 45 to 54 price.
				Dim artnr = Trim(Mid(line, 6, 8))
				Dim extension = Mid(line, 14, 6)
				' A non-zero extension is appended after a dash as written, zeros included: number
				' "1234" with extension "000010" becomes "1234-000010". CDbl runs outside the Try,
				' so a non-numeric extension or price stops the handler.
				If CDbl(extension) <> 0 Then artnr = artnr & "-" & Trim(extension)
				Dim benamning = Trim(Mid(line, 20, 25))
				Dim enhet = ""
				Dim ean = ""
				Dim price As Double = CDbl(Trim(Mid(line, 45, 10)))
				Dim g = Trim(Mid(line, 4, 2))
				Dim discount As Double = 0

				Try
					If Not articletypecash.ContainsKey(g) Then
						articletypecash(g) = ""
						For Each line2 In fagerhultlinesdiscount
							If Not line2 = "" Then
								Dim fields() As String = Split(line2, ";")
								If fields(0) = g Then
									articletypecash(g) = fields(1)
								End If
							End If
						Next

						If articletypecash(g) = "" Then
							articletypecash(g) = "0"
						End If

					End If

					If price.Equals(0D) = False Then
						' The file value is a whole percent: 20 turns a price of 100 into a buy
						' price of 80.00.
						discount = Math.Round(price * (1 - (articletypecash(g) / 100)), 2)
					End If

				Catch ex As Exception
					log("discountcash")
				End Try

				If Not artnr = "" Then

					If Not unitcash.ContainsKey(enhet) Then
						AddUnitToCash(unitcash, enhet, articleUnitPropperty)
					End If

					Dim articleExists As Boolean
					Dim articleId As Integer
					articleId = GetArticleId(artnr, articleNumberPrefix, articleSupplierValue, articleId, articleExists)

					If articleExists Then
						UpdateArticle(price, unitcash, enhet, articleId, benamning, discount, ean, articleSupplierValue, artnr)
					Else
						AddArticle(price, artnr, unitcash, enhet, articleNumberPrefix, articleSupplierValue, benamning, discount, ean)
					End If

					conn.Close()
				End If
				' Only non-blank lines reach this counter and the sync-time stamp.
				counter = counter + 1
				UpdateSyncTime(rs1("id"))
			End If
		Next
		UpdateSyncStatistics(total, counter, rs1("id"))

	End Sub

	''' <summary>
	''' Imports a semicolon price file with a header line and no discount file; str_parameter2 holds
	''' a markup percentage instead. The file price becomes the buy price and the marked-up price
	''' the sale price.
	''' </summary>
	Public Sub syncHandlerMalmbergs()

		Dim unitcash As New Dictionary(Of String, String)
		Dim pricefile = rs1("str_parameter1")
		Dim extrapercent = Trim(rs1("str_parameter2"))
		Dim articleNumberPrefix = Trim(rs1("str_parameter3"))
		Dim int_supplier = Trim(rs1("str_parameter4"))
		If int_supplier = "" Then
			int_supplier = "Malmbergs"
		End If

		conn = New Global.System.Data.SqlClient.SqlConnection(dsn)

		conn.Open()
		Dim articleUnitPropperty As Object = New SqlCommand("select top 1 id from object_property where str_name = 'article_unit'", conn).ExecuteScalar
		Dim articleSupplierValue As Object = GetArticleSupplierValue(New SqlCommand("select top 1 id from object_property where str_name = 'article_supplier'", conn).ExecuteScalar, int_supplier)

		If rs1("str_parameter5") = "1" Then
			insertPricelistIfNotExists(articleSupplierValue)
		End If

		Dim malmlines As List(Of String) = File.ReadAllLines(pricefile, Encoding.Default).ToList

		Dim total As Integer = malmlines.Count
		Dim counter As Integer = 0
		Dim counter2 As Integer = 0

		For Each line In malmlines

			UpdateSyncStatistics(total, counter, rs1("id"))

			Dim fields() As String = Split(line, ";")

			' counter2 > 0 skips the header line, and UBound >= 5 requires at least six fields;
			' shorter lines are counted but not imported. And does not short-circuit, so both
			' sides are always evaluated.
			If counter2 > 0 And UBound(fields) >= 5 Then

				Dim artnr = fields(1)
				Dim benamning = fields(2)
				Dim ean = fields(4)
				Dim enhet = fields(3)
				' Dots are removed as thousands separators before the implicit conversion, e.g.
				' "1.234,50" becomes 1234.5 under a comma-decimal culture.
				Dim price As Double = Replace(fields(5), ".", "")

				' An empty markup means 0; "10" turns a file price of 100 into a sale price of
				' 110.00.
				Dim _newprice As Double = Math.Round(price * (1 + If(extrapercent = "", 0D, CDbl(extrapercent)) / 100), 2)

				If Not artnr = "" Then

					' Field 4, held in ean, is what serves as the unit: it keys the unit cache and
					' is passed as the unit. Field 3, held in enhet, is passed in the badge
					' position.
					If Not unitcash.ContainsKey(ean) Then
						AddUnitToCash(unitcash, ean, articleUnitPropperty)
					End If

					Dim articleExists As Boolean
					Dim articleId As Integer
					articleId = GetArticleId(artnr, articleNumberPrefix, articleSupplierValue, articleId, articleExists)

					If articleExists Then
						UpdateArticle(_newprice, unitcash, ean, articleId, benamning, price, enhet, articleSupplierValue, artnr)
					Else
						AddArticle(_newprice, artnr, unitcash, ean, articleNumberPrefix, articleSupplierValue, benamning, price, enhet)
					End If

					conn.Close()
				End If
			End If
			counter2 = counter2 + 1
			counter = counter + 1
			UpdateSyncTime(rs1("id"))
		Next
		UpdateSyncStatistics(total, counter, rs1("id"))

	End Sub
	''' <summary>
	''' Follows the EIO-or-line flow with SelgaArticle rows. The discount file holds semicolon
	''' group;value lines, and the value is read as thousandths of the sale price.
	''' </summary>
	Public Sub syncHandlerSelga()

		Dim unitcash As New Dictionary(Of String, String)
		Dim articletypecash As New Dictionary(Of String, String)

		Dim pricefile = rs1("str_parameter1")
		Dim discountfile = rs1("str_parameter2")
		Dim articleNumberPrefix = Trim(rs1("str_parameter3"))
		Dim int_supplier = Trim(rs1("str_parameter4"))
		If int_supplier = "" Then
			int_supplier = "Selga"
		End If

		conn = New Global.System.Data.SqlClient.SqlConnection(dsn)

		conn.Open()
		Dim articleUnitPropperty As Object = New SqlCommand("select top 1 id from object_property where str_name = 'article_unit'", conn).ExecuteScalar
		Dim articleSupplierValue As Object = GetArticleSupplierValue(New SqlCommand("select top 1 id from object_property where str_name = 'article_supplier'", conn).ExecuteScalar, int_supplier)

		If rs1("str_parameter5") = "1" Then
			insertPricelistIfNotExists(articleSupplierValue)
		End If


		Dim articlesToBuy As New List(Of SelgaArticle)

		If Price.Eio.EioParser.IsEioFile(pricefile) Then
			Dim articles = New Price.Eio.EioParser(pricefile).GetArticleItterator(Price.Eio.VendorCode.Selga)
			Try
				Dim arts As List(Of Price.Eio.Article) = New List(Of Price.Eio.Article)
				For Each article In articles
					articlesToBuy.Add(New Price.Selga.SelgaArticle(article))
					arts.Add(article)
				Next
			Catch ex As Exception
				log($"Error on parsing eio price list {ex.Message} - {ex.StackTrace}")
			End Try
		Else
			' GetFilePriceLines returns no lines when str_parameter1 is empty, and blank lines are
			' passed to SelgaArticle unfiltered.
			Dim priceLines = GetFilePriceLines(pricefile)
			articlesToBuy = priceLines.Select(Function(s) New Selga.SelgaArticle(s)).ToList()
		End If

		' Empty when str_parameter2 is empty; every group is then cached as "0", and Inpris equals
		' Utpris whenever Utpris is non-zero.
		Dim discountLines = GetFileDiscountLines(discountfile)

		Dim total As Integer = articlesToBuy.Count
		Dim counter As Integer = 0

		For Each line As SelgaArticle In articlesToBuy

			UpdateSyncStatistics(total, counter, rs1("id"))

			Try
				If Not articletypecash.ContainsKey(line.Materialklass) Then
					articletypecash(line.Materialklass) = ""
					For Each line2 In discountLines
						If Not line2 = "" Then
							Dim fields() As String = Split(line2, ";")
							If fields(0) = line.Materialklass Then
								articletypecash(line.Materialklass) = fields(1)
							End If
						End If
					Next

					If articletypecash(line.Materialklass) = "" Then
						articletypecash(line.Materialklass) = "0"
					End If

				End If

				If line.Utpris.Equals(0D) = False Then
					' Read as thousandths: "125" gives 0.125, so a Utpris of 80 becomes an Inpris
					' of 70.00.
					line.Inpris = Math.Round(line.Utpris * (1 - (articletypecash(line.Materialklass) / 1000)), 2)
				End If

			Catch ex As Exception
				log("discountcash")
			End Try

			If Not line.ArtNr = "" Then

				If Not unitcash.ContainsKey(line.Enhet) Then
					AddUnitToCash(unitcash, line.Enhet, articleUnitPropperty)
				End If

				Dim articleExists As Boolean
				Dim articleId As Integer
				articleId = GetArticleId(line.ArtNr, articleNumberPrefix, articleSupplierValue, articleId, articleExists)

				If articleExists Then
					UpdateArticle(line.Utpris, unitcash, line.Enhet, articleId, line.Benamning, line.Inpris, line.Ean, articleSupplierValue, line.ArtNr)
				Else
					AddArticle(line.Utpris, line.ArtNr, unitcash, line.Enhet, articleNumberPrefix, articleSupplierValue, line.Benamning, line.Inpris, line.Ean)
				End If

				conn.Close()

			End If

			counter = counter + 1

			UpdateSyncTime(rs1("id"))

		Next
		UpdateSyncStatistics(total, counter, rs1("id"))

	End Sub
	''' <summary>
	''' Follows the EIO-or-line flow with SolarArticle rows. A failure while setting up the parser
	''' or reading the file is rethrown with context instead of only being logged. The discount file
	''' has a header line, the material class in field 1 and a whole percent in field 5.
	''' </summary>
	Public Sub syncHandlerSolar()

		Dim unitcash As New Dictionary(Of String, String)
		Dim articletypecash As New Dictionary(Of String, String)

		Dim pricefile = rs1("str_parameter1")
		Dim discountfile = rs1("str_parameter2")
		Dim articleNumberPrefix = Trim(rs1("str_parameter3"))
		Dim int_supplier = Trim(rs1("str_parameter4"))
		If int_supplier = "" Then
			int_supplier = "Solar"
		End If

		conn = New Global.System.Data.SqlClient.SqlConnection(dsn)

		conn.Open()
		Dim articleUnitPropperty As Object = New SqlCommand("select top 1 id from object_property where str_name = 'article_unit'", conn).ExecuteScalar
		Dim articleSupplierValue As Object = GetArticleSupplierValue(New SqlCommand("select top 1 id from object_property where str_name = 'article_supplier'", conn).ExecuteScalar, int_supplier)

		If rs1("str_parameter5") = "1" Then
			insertPricelistIfNotExists(articleSupplierValue)
		End If

		Dim solarArticles As New List(Of SolarArticle)
		Dim solarlines As New List(Of String)

		If Price.Eio.EioParser.IsEioFile(pricefile) Then

			Try
				' The raw lines are read even for EIO files, because total below is taken from
				' their count.
				solarlines = GetFilePriceLines(pricefile)

				Dim articles = New Price.Eio.EioParser(pricefile).GetArticleItterator(Price.Eio.VendorCode.Solar)

				Try
					Dim arts As List(Of Price.Eio.Article) = New List(Of Price.Eio.Article)
					For Each article In articles
						solarArticles.Add(New Price.Solar.SolarArticle(article))
						arts.Add(article)
					Next
				Catch ex As Exception
					log($"Error on parsing eio price list {ex.Message} - {ex.StackTrace}")
				End Try
			Catch ex As Exception
				' Setup errors are wrapped and rethrown, while the inner Try still only logs
				' errors hit during iteration and keeps the rows already read.
				Throw New Exception($"Error on setting up eio parser {ex.Message} - {ex.InnerException?.Message} - {ex.StackTrace}", ex)
			End Try

		Else
			Try
				solarlines = GetFilePriceLines(pricefile)
				' The file is read a second time and its first line skipped as a header; the count
				' in solarlines still includes that header.
				Dim solarlinesNonEio = GetFilePriceLines(pricefile).Skip(1)
				solarArticles = solarlinesNonEio.Select(Function(line) New SolarArticle(line)).ToList

			Catch ex As Exception
				Throw New Exception($"Error on setting up and parsing Solar price file {ex.Message} - {ex.InnerException?.Message} - {ex.StackTrace}", ex)
			End Try
		End If

		Dim solardiscountlines As List(Of String) = GetFileDiscountLines(discountfile)

		Dim total As Integer = solarlines.Count
		Dim counter As Integer = 0
		Dim counter2 As Integer = 0

		For Each line In solarArticles

			UpdateSyncStatistics(total, counter, rs1("id"))

			Try
				If Not articletypecash.ContainsKey(line.Materialklass) Then
					articletypecash(line.Materialklass) = ""
					' The first discount line is a header. A later line with 15 in field 5 turns a
					' Utpris of 200 into an Inpris of 170.00.
					For Each line2 In solardiscountlines.Skip(1)
						If Not Trim(line2) = "" Then
							Dim fields() As String = Split(line2, ";")
							If fields(1) = line.Materialklass Then
								articletypecash(line.Materialklass) = fields(5)
							End If
						End If
					Next

					If articletypecash(line.Materialklass) = "" Then
						articletypecash(line.Materialklass) = "0"
					End If

				End If

				If line.Utpris.Equals(0D) = False Then
					line.Inpris = Math.Round(line.Utpris * (1 - (articletypecash(line.Materialklass) / 100)), 2)
				End If

			Catch ex As Exception
				log("discountcash")
			End Try

			If Not line.ArtNr = "" Then

				If Not unitcash.ContainsKey(line.Enhet) Then
					AddUnitToCash(unitcash, line.Enhet, articleUnitPropperty)
				End If

				Dim articleExists As Boolean
				Dim articleId As Integer
				articleId = GetArticleId(line.ArtNr, articleNumberPrefix, articleSupplierValue, articleId, articleExists)

				If articleExists Then
					UpdateArticle(line.Utpris, unitcash, line.Enhet, articleId, line.Benamning, line.Inpris, line.Ean, articleSupplierValue, line.ArtNr)
				Else
					AddArticle(line.Utpris, line.ArtNr, unitcash, line.Enhet, articleNumberPrefix, articleSupplierValue, line.Benamning, line.Inpris, line.Ean)
				End If

				conn.Close()

			End If

			counter = counter + 1

			UpdateSyncTime(rs1("id"))

			counter2 = counter2 + 1
		Next
		UpdateSyncStatistics(total, counter, rs1("id"))

	End Sub
	''' <summary>
	''' Imports a fixed-width price file whose first line is skipped, with a semicolon discount file
	''' whose first field is the group and third field a whole percent.
	''' </summary>
	Public Sub syncHandlerCopiax()

		Dim unitcash As New Dictionary(Of String, String)
		Dim articletypecash As New Dictionary(Of String, String)

		Dim pricefile = rs1("str_parameter1")
		Dim discountfile = rs1("str_parameter2")
		Dim articleNumberPrefix = Trim(rs1("str_parameter3"))
		Dim int_supplier = Trim(rs1("str_parameter4"))
		If int_supplier = "" Then
			int_supplier = "Copiax"
		End If

		conn = New Global.System.Data.SqlClient.SqlConnection(dsn)

		conn.Open()
		Dim articleUnitPropperty As Object = New SqlCommand("select top 1 id from object_property where str_name = 'article_unit'", conn).ExecuteScalar
		Dim articleSupplierValue As Object = GetArticleSupplierValue(New SqlCommand("select top 1 id from object_property where str_name = 'article_supplier'", conn).ExecuteScalar, int_supplier)

		If rs1("str_parameter5") = "1" Then
			insertPricelistIfNotExists(articleSupplierValue)
		End If

		Dim copiaxlines = GetFilePriceLines(pricefile)
		Dim copiaxlinesdiscount As List(Of String) = GetFileDiscountLines(discountfile)

		Dim total As Integer = copiaxlines.Count
		Dim counter As Integer = 0
		Dim counter2 As Integer = 0

		For Each line In copiaxlines


			UpdateSyncStatistics(total, counter, rs1("id"))

			' counter2 is 0 only on the first line, which is therefore skipped as a header.
			If counter2 > 0 Then

				' Columns: 1 to 9 number, 22 to 81 name, 151 to 160 price, 168 to 177 unit, 190 to
				' 192 group, 205 to 217 EAN. Mid returns a shorter or empty string for short
				' lines, so only the CDbl of the price can throw, and it does so outside the Try.
				Dim artnr = Trim(Left(line, 9))
				Dim benamning = Trim(Mid(line, 22, 60))
				Dim enhet = Trim(Mid(line, 168, 10))
				Dim ean = Trim(Mid(line, 205, 13))
				Dim price As Double = CDbl(Trim(Mid(line, 151, 10)))
				Dim discount As Double = 0
				Dim g = Trim(Mid(line, 190, 3))

				Try
					If Not articletypecash.ContainsKey(g) Then
						articletypecash(g) = ""
						For Each line2 In copiaxlinesdiscount
							If Trim(line2) <> "" Then
								Dim fields() As String = Split(line2, ";")
								If fields(0) = g Then
									articletypecash(g) = fields(2)
								End If
							End If
						Next

						If articletypecash(g) = "" Then
							articletypecash(g) = "0"
						End If
					End If

					If price.Equals(0D) = False Then
						' A value of 30 on a price of 250 gives a buy price of 175.00.
						discount = Math.Round(price * (1 - (articletypecash(g) / 100)), 2)
					End If

				Catch ex As Exception
					log("discountcash")
				End Try

				If Not artnr = "" Then

					If Not unitcash.ContainsKey(enhet) Then
						AddUnitToCash(unitcash, enhet, articleUnitPropperty)
					End If

					Dim articleExists As Boolean
					Dim articleId As Integer
					articleId = GetArticleId(artnr, articleNumberPrefix, articleSupplierValue, articleId, articleExists)

					If articleExists Then
						UpdateArticle(price, unitcash, enhet, articleId, benamning, discount, ean, articleSupplierValue, artnr)
					Else
						AddArticle(price, artnr, unitcash, enhet, articleNumberPrefix, articleSupplierValue, benamning, discount, ean)
					End If

					conn.Close()

				End If
			End If

			counter2 = counter2 + 1
			counter = counter + 1

			UpdateSyncTime(rs1("id"))


		Next
		UpdateSyncStatistics(total, counter, rs1("id"))

	End Sub

	''' <summary>
	''' Imports a UTF-8 price file parsed by OnninenBasePrice and a discount file parsed by
	''' OnninenArticleDiscount, whose first line is skipped. The list price is the sale price; the
	''' buy price comes from a matching discount row's CalculateDiscount, or equals the list price
	''' when none matches.
	''' </summary>
	Public Sub syncHandlerOnninen()
		Dim unitcash As New Dictionary(Of String, String)
		Dim articletypecash As New Dictionary(Of String, String)

		Dim pricefile = rs1("str_parameter1")
		Dim discountfile = rs1("str_parameter2")
		Dim articleNumberPrefix = Trim(rs1("str_parameter3"))
		Dim int_supplier = Trim(rs1("str_parameter4"))
		If int_supplier = "" Then
			int_supplier = "Onninen"
		End If

		conn = New Global.System.Data.SqlClient.SqlConnection(dsn)

		conn.Open()
		Dim articleUnitPropperty As Object = New SqlCommand("select top 1 id from object_property where str_name = 'article_unit'", conn).ExecuteScalar
		Dim articleSupplierValue As Object = GetArticleSupplierValue(New SqlCommand("select top 1 id from object_property where str_name = 'article_supplier'", conn).ExecuteScalar, int_supplier)

		If rs1("str_parameter5") = "1" Then
			insertPricelistIfNotExists(articleSupplierValue)
		End If

		' The price file is read as UTF-8, while the discount file still uses Encoding.Default.
		Dim lines1 = GetFilePriceLines(pricefile, System.Text.Encoding.UTF8)
		Dim discounts = GetFileDiscountLines(discountfile)

		Dim total As Integer = lines1.Count
		Dim currentRow As Integer = 0

		Dim discountRows As List(Of OnninenArticleDiscount) = New List(Of OnninenArticleDiscount)

		' All discount rows are parsed once up front; each price line then searches them linearly.
		For Each row In discounts.Skip(1)
			Dim discountRow = New OnninenArticleDiscount(row)
			discountRows.Add(discountRow)
		Next

		For Each line In lines1
			UpdateSyncStatistics(total, currentRow, rs1("id"))

			' Every line, the first included, is parsed as a price row.
			Dim priceRow As OnninenBasePrice = New OnninenBasePrice(line)
			' Starts as the list price, so without a matching discount, or with a zero price, the
			' buy price equals the sale price.
			Dim nettoPrice = priceRow.Price

			If Not priceRow.Price = 0 Then

				' Find returns the first row matching the article number and, separately, the
				' first row matching the discount group.
				Dim discountArticle = discountRows.Find(Function(s) s.ArticleNumber = priceRow.ArticleNumber)
				Dim discountGroup = discountRows.Find(Function(s) s.DiscountGroup = priceRow.DiscountGroup)

				If Not discountArticle Is Nothing Then
					nettoPrice = discountArticle.CalculateDiscount(priceRow)
				End If

				' The group match is applied after the article match, so when both exist the group
				' result is kept.
				If Not discountGroup Is Nothing Then
					nettoPrice = discountGroup.CalculateDiscount(priceRow)
				End If

			End If

			If Not priceRow.ArticleNumber = "" Then
				If Not unitcash.ContainsKey(priceRow.Unit) Then
					AddUnitToCash(unitcash, priceRow.Unit, articleUnitPropperty)
				End If

				Dim articleExists As Boolean
				Dim articleId As Integer
				articleId = GetArticleId(priceRow.ArticleNumber, articleNumberPrefix, articleSupplierValue, articleId, articleExists)

				If articleExists Then
					UpdateArticle(priceRow.Price, unitcash, priceRow.Unit, articleId, priceRow.Name, nettoPrice, priceRow.EanCode, articleSupplierValue, priceRow.ArticleNumber)
				Else
					AddArticle(priceRow.Price, priceRow.ArticleNumber, unitcash, priceRow.Unit, articleNumberPrefix, articleSupplierValue, priceRow.Name, nettoPrice, priceRow.EanCode)
				End If

				conn.Close()

			End If

			currentRow = currentRow + 1
			UpdateSyncTime(rs1("id"))
		Next
		UpdateSyncStatistics(total, currentRow, rs1("id"))
	End Sub
	''' <summary>
	''' Imports a price file and a discount file parsed by CarpingsBasePrice and
	''' CarpingsArticleDiscount, with prices in hundredths. A discount row can match by article
	''' group, giving a percentage off the list price, or by article number, giving a fixed net
	''' price.
	''' </summary>
	Public Sub syncHandlerCarpings()
		Dim unitcash As New Dictionary(Of String, String)
		Dim articletypecash As New Dictionary(Of String, String)
		Dim discountcash As New Dictionary(Of String, String)

		Dim pricefile = rs1("str_parameter1")
		Dim discountfile = rs1("str_parameter2")
		Dim articleNumberPrefix = Trim(rs1("str_parameter3"))
		Dim int_supplier = Trim(rs1("str_parameter4"))
		If int_supplier = "" Then
			int_supplier = "Carpings"
		End If

		conn = New Global.System.Data.SqlClient.SqlConnection(dsn)

		conn.Open()
		Dim articleUnitPropperty As Object = New SqlCommand("select top 1 id from object_property where str_name = 'article_unit'", conn).ExecuteScalar
		Dim articleSupplierValue As Object = GetArticleSupplierValue(New SqlCommand("select top 1 id from object_property where str_name = 'article_supplier'", conn).ExecuteScalar, int_supplier)

		If rs1("str_parameter5") = "1" Then
			insertPricelistIfNotExists(articleSupplierValue)
		End If

		Dim lines1 = GetFilePriceLines(pricefile)
		Dim discounts = GetFileDiscountLines(discountfile)

		Dim discountRows As List(Of CarpingsArticleDiscount) = New List(Of CarpingsArticleDiscount)

		' Every discount line is parsed, the first included.
		For Each row In discounts
			Dim discountRow As CarpingsArticleDiscount = New CarpingsArticleDiscount(row)
			discountRows.Add(discountRow)
		Next

		Dim total As Integer = lines1.Count
		Dim currentRow As Integer = 0

		For Each line In lines1
			UpdateSyncStatistics(total, currentRow, rs1("id"))

			' line is a String here, so Count is its number of characters. Lines shorter than five
			' characters are skipped and not counted in currentRow.
			If line.Count >= 5 Then
				Dim priceRow As CarpingsBasePrice = New CarpingsBasePrice(line)
				' Starts at 0, so a priced row with no matching discount is written with a buy
				' price of 0.
				Dim nettoPrice As Double = 0

				If Not priceRow.Price = 0 Then

					Dim discountGroup = discountRows.Find(Function(s) s.ArticleGroup = priceRow.ArticleGroup)
					Dim discountArticle = discountRows.Find(Function(s) s.ArticleNumber = priceRow.ArticleNumber)

					If Not discountGroup Is Nothing Then
						' The group discount is tenths of a percent applied to a list price in
						' hundredths: Price 10000 with Discount 250 gives 100 * 0.75 = 75.00.
						nettoPrice = Math.Round(priceRow.Price / 100 * (1 - (discountGroup.Discount / 1000)), 2)
					End If

					' An article-specific net price is applied last and overrides the group
					' result; NetPrice 6450 gives 64.50.
					If Not discountArticle Is Nothing Then
						nettoPrice = discountArticle.NetPrice / 100
					End If

				End If


				' Rows carry no EAN, so the badge is written empty.
				Dim eanCode As String = ""

				If Not priceRow.ArticleNumber = "" Then
					If Not unitcash.ContainsKey(priceRow.Unit) Then
						AddUnitToCash(unitcash, priceRow.Unit, articleUnitPropperty)
					End If

					Dim articleExists As Boolean
					Dim articleId As Integer
					articleId = GetArticleId(priceRow.ArticleNumber, articleNumberPrefix, articleSupplierValue, articleId, articleExists)

					If articleExists Then
						' The sale price is converted from hundredths here as well, so the
						' price-list write also receives the converted value.
						UpdateArticle(priceRow.Price / 100, unitcash, priceRow.Unit, articleId, priceRow.ArticleName, nettoPrice, eanCode, articleSupplierValue, priceRow.ArticleNumber)
					Else
						AddArticle(priceRow.Price / 100, priceRow.ArticleNumber, unitcash, priceRow.Unit, articleNumberPrefix, articleSupplierValue, priceRow.ArticleName, nettoPrice, eanCode)
					End If

					conn.Close()
				End If

				currentRow = currentRow + 1

				UpdateSyncTime(rs1("id"))
			End If
		Next
		UpdateSyncStatistics(total, currentRow, rs1("id"))
	End Sub

	''' <summary>
	''' Imports a fixed-width price file in which only records starting with "2" are articles.
	''' Discounts come from a fixed-width file keyed by the purchase-article code in columns 51 to
	''' 56.
	''' </summary>
	Public Sub syncHandlerDahl()

		Dim unitcash As New Dictionary(Of String, String)
		Dim articletypecash As New Dictionary(Of String, String)

		Dim pricefile = rs1("str_parameter1")
		Dim discountfile = rs1("str_parameter2")
		Dim articleNumberPrefix = Trim(rs1("str_parameter3"))
		Dim int_supplier = Trim(rs1("str_parameter4"))
		If int_supplier = "" Then
			int_supplier = "Dahl"
		End If

		conn = New Global.System.Data.SqlClient.SqlConnection(dsn)

		conn.Open()
		Dim articleUnitPropperty As Object = New SqlCommand("select top 1 id from object_property where str_name = 'article_unit'", conn).ExecuteScalar
		Dim articleSupplierValue As Object = GetArticleSupplierValue(New SqlCommand("select top 1 id from object_property where str_name = 'article_supplier'", conn).ExecuteScalar, int_supplier)

		If rs1("str_parameter5") = "1" Then
			insertPricelistIfNotExists(articleSupplierValue)
		End If

		Dim dahllines As List(Of String) = GetFilePriceLines(pricefile)
		Dim dahllinesdiscount As List(Of String) = GetFileDiscountLines(discountfile)

		Dim total As Integer = dahllines.Count
		Dim counter As Integer = 0

		For Each line In dahllines

			UpdateSyncStatistics(total, counter, rs1("id"))

			' Other record types are counted and stamped but not imported.
			If Mid(line, 1, 1) = "2" Then

				Dim artnr = Trim(Mid(line, 2, 15))
				Dim benamning = Trim(Mid(line, 17, 30))
				Dim enhet = Trim(Mid(line, 47, 4))
				Dim purchaseArt As String = Trim(Mid(line, 51, 6))
				Dim pricegroup = Trim(Mid(line, 57, 1))
				Dim articlegroup = Trim(Mid(line, 58, 1))
				' Dots become commas before the implicit conversion to Double, which suits a
				' comma-decimal culture. This runs outside the Try, so a non-numeric price stops
				' the handler.
				Dim price As Double = Replace(Trim(Mid(line, 59, 10)), ".", ",")
				Dim origin = Trim(Mid(line, 69, 9)) 'ursprungskod
				Dim stockflag = Trim(Mid(line, 78, 1))
				Dim automaticstockorder = Trim(Mid(line, 79, 1))
				Dim ean = Trim(Mid(line, 80, 13))
				Dim discount As Double = 0

				Try
					If Not articletypecash.ContainsKey(purchaseArt) Then
						articletypecash(purchaseArt) = ""
						For Each line2 In dahllinesdiscount
							If Not Trim(line2) = "" Then
								' Discount lines carry the group in columns 1 to 6 and a whole
								' percent in columns 40 to 43. Every non-blank line's percent is
								' converted before the group is compared, and the last match wins.
								Dim discountGroup = Trim(Mid(line2, 1, 6))
								Dim discountPercent As Double = Replace(Mid(line2, 40, 4), ".", ",")
								If discountGroup = purchaseArt Then
									articletypecash(purchaseArt) = discountPercent
								End If
							End If
						Next

						If articletypecash(purchaseArt) = "" Then
							articletypecash(purchaseArt) = "0"
						End If

					End If

					If price.Equals(0D) = False Then
						' A cached 35 turns a price of 200 into a buy price of 130.00.
						discount = Math.Round(price * (1 - (articletypecash(purchaseArt) / 100)), 2)
					End If

				Catch ex As Exception
					log("discountcash")
				End Try

				If Not artnr = "" Then

					If Not unitcash.ContainsKey(enhet) Then
						AddUnitToCash(unitcash, enhet, articleUnitPropperty)
					End If

					Dim articleExists As Boolean
					Dim articleId As Integer
					articleId = GetArticleId(artnr, articleNumberPrefix, articleSupplierValue, articleId, articleExists)

					If articleExists Then
						UpdateArticle(price, unitcash, enhet, articleId, benamning, discount, ean, articleSupplierValue, artnr)
					Else
						AddArticle(price, artnr, unitcash, enhet, articleNumberPrefix, articleSupplierValue, benamning, discount, ean)
					End If

					conn.Close()
				End If
			End If

			counter = counter + 1

			UpdateSyncTime(rs1("id"))

		Next
		UpdateSyncStatistics(total, counter, rs1("id"))

	End Sub

	''' <summary>
	''' Imports an Excel workbook through EPPlus's ExcelPackage, taking the columns in importColumns
	''' by header name from every worksheet. Beijerpris becomes the sale price and Avtalspris the
	''' buy price; no discount file is used and the badge is written empty.
	''' </summary>
	Public Sub syncHandlerBeijer()

		Dim articletypecash As New Dictionary(Of String, String)
		Dim unitcash As New Dictionary(Of String, String)

		Dim pricefile = rs1("str_parameter1")
		Dim discountfile = rs1("str_parameter2")
		Dim articleNumberPrefix = Trim(rs1("str_parameter3"))
		Dim int_supplier = Trim(rs1("str_parameter4"))
		If int_supplier = "" Then
			int_supplier = "Beijer"
		End If

		conn = New Global.System.Data.SqlClient.SqlConnection(dsn)

		conn.Open()
		Dim articleUnitPropperty As Object = New SqlCommand("select top 1 id from object_property where str_name = 'article_unit'", conn).ExecuteScalar
		Dim articleSupplierValue As Object = GetArticleSupplierValue(New SqlCommand("select top 1 id from object_property where str_name = 'article_supplier'", conn).ExecuteScalar, int_supplier)

		If rs1("str_parameter5") = "1" Then
			insertPricelistIfNotExists(articleSupplierValue)
		End If

		Dim importColumns As New List(Of String) From {
			"Benämning", "Artikelnummer", "Enhet", "Beijerpris", "Avtalspris"
		}

		Dim importLines As New List(Of Dictionary(Of String, String))
		Using pck = New ExcelPackage(New FileInfo(pricefile))
			For Each worksheet In pck.Workbook.Worksheets
				Dim colCoords As New Dictionary(Of String, Integer?)
				' Row 1 is the header. Its cells are matched to the wanted names ignoring case,
				' empty cells are tolerated by the null-conditional reads, and the first matching
				' cell wins.
				Dim rangeFirstRow = worksheet.Cells(1, 1, 1, worksheet.Dimension.End.Column)

				' Columns missing from a sheet are left out of colCoords and later read as empty
				' strings.
				For Each col In importColumns
					Dim firstCol = rangeFirstRow.FirstOrDefault(Function(x) col.Equals(x?.Value?.ToString, StringComparison.OrdinalIgnoreCase))?.Start.Column
					If firstCol.HasValue Then
						colCoords.Add(col, firstCol)
					End If
				Next

				'loop all rows
				For i = 2 To worksheet.Dimension.End.Row
					' Rows 2 to the sheet's last used row are read, and every row, blank ones
					' included, becomes an entry holding all five keys.
					Dim importLine As New Dictionary(Of String, String)
					For Each col In importColumns
						If Not colCoords.Keys.Any(Function(x) x = col) Then
							importLine.Add(col, String.Empty)
						Else
							' A cell with no value becomes an empty string.
							importLine.Add(col, If(worksheet.Cells(i, colCoords(col).Value, i, colCoords(col).Value).Value?.ToString, String.Empty))
						End If
					Next
					importLines.Add(importLine)
				Next
			Next
		End Using

		' total spans the rows of all worksheets together.
		Dim total = importLines.Count
		Dim counter As Integer = 0

		For Each line In importLines
			UpdateSyncStatistics(total, counter, rs1("id"))
			Dim artnr = line("Artikelnummer")
			Dim benamning = line("Benämning")
			Dim enhet = line("Enhet")
			Dim purchaseArt As String = String.Empty
			' Double.Parse runs outside any Try, so an empty or non-numeric price cell, including
			' one from a missing column, stops the handler.
			Dim avtal = Double.Parse(line("Avtalspris"))
			Dim beijer = Double.Parse(line("Beijerpris"))

			If Not artnr = "" Then
				If Not unitcash.ContainsKey(enhet) Then
					AddUnitToCash(unitcash, enhet, articleUnitPropperty)
				End If

				Dim articleExists As Boolean
				Dim articleId As Integer
				articleId = GetArticleId(artnr, articleNumberPrefix, articleSupplierValue, articleId, articleExists)

				If articleExists Then
					UpdateArticle(beijer, unitcash, enhet, articleId, benamning, avtal, purchaseArt, articleSupplierValue, artnr)
				Else
					AddArticle(beijer, artnr, unitcash, enhet, articleNumberPrefix, articleSupplierValue, benamning, avtal, purchaseArt)
				End If

				conn.Close()
			End If

			counter = counter + 1

			UpdateSyncTime(rs1("id"))
		Next
		UpdateSyncStatistics(total, counter, rs1("id"))
	End Sub

	''' <summary>
	''' Imports a semicolon file whose header row names the columns ARTIKEL, BESKRIVNING, ENHET,
	''' BRUTTOPRIS and NETTOPRIS. BRUTTOPRIS, held in discount, becomes the sale price, and
	''' NETTOPRIS, held in price, becomes the buy price.
	''' </summary>
	Public Sub syncHandlerBevego()
		Dim unitcash As New Dictionary(Of String, String)
		Dim articletypecash As New Dictionary(Of String, String)

		Dim pricefile = rs1("str_parameter1")
		Dim discountfile = rs1("str_parameter2")
		Dim articleNumberPrefix = Trim(rs1("str_parameter3"))
		Dim int_supplier = Trim(rs1("str_parameter4"))
		If int_supplier = "" Then
			int_supplier = "Bevego"
		End If

		conn = New Global.System.Data.SqlClient.SqlConnection(dsn)

		conn.Open()
		Dim articleUnitPropperty As Object = New SqlCommand("select top 1 id from object_property where str_name = 'article_unit'", conn).ExecuteScalar
		Dim articleSupplierValue As Object = GetArticleSupplierValue(New SqlCommand("select top 1 id from object_property where str_name = 'article_supplier'", conn).ExecuteScalar, int_supplier)

		If rs1("str_parameter5") = "1" Then
			insertPricelistIfNotExists(articleSupplierValue)
		End If

		Dim importColumns As New List(Of String) From {
			"ARTIKEL", "BESKRIVNING", "ENHET", "BRUTTOPRIS", "NETTOPRIS"
		}

		Dim importLines As New List(Of Dictionary(Of String, String))
		Dim pricelines = File.ReadAllLines(pricefile, Encoding.Default).ToList

		Dim keyValue As New Dictionary(Of String, Integer?)
		Dim firstRow As String() = pricelines.FirstOrDefault()?.Split(";"c)

		For Each col In importColumns
			' Array.IndexOf matches header names exactly, case included; columns it does not find
			' stay unmapped and are read as empty strings.
			Dim firstCol = Array.IndexOf(firstRow, col)
			If firstCol > -1 Then
				keyValue.Add(col, New Nullable(Of Integer)(firstCol))
			End If
		Next

		'loop all rows
		Try
			' Starts at index 1 to skip the header row.
			For i = 1 To pricelines.Count - 1
				Dim importLine As New Dictionary(Of String, String)
				Dim row As String() = pricelines(i).Split(";"c)
				If keyValue.Values.Any(Function(x) x.Value >= row.Length) Then Continue For

				For Each col In importColumns
					If Not keyValue.Keys.Any(Function(x) x = col) Then
						importLine.Add(col, String.Empty)
					Else
						Dim colNr As Nullable(Of Integer) = keyValue(col)
						importLine.Add(col, row(colNr))
					End If
				Next
				importLines.Add(importLine)
			Next
		Catch ex As Exception
			' A row shorter than a mapped column index is skipped. Any other failure here ends the
			' import before any article is written.
			Return
		End Try

		Dim total = importLines.Count
		Dim counter As Integer = 0

		For Each line In importLines
			UpdateSyncStatistics(total, counter, rs1("id"))
			Dim artnr = line("ARTIKEL")
			Dim benamning = line("BESKRIVNING")
			Dim enhet = line("ENHET")
			Dim purchaseArt As String = String.Empty
			' Dots become commas before Double.Parse, which suits a comma-decimal culture, so
			' "12.50" reads as 12.5. An empty price throws here and stops the handler.
			Dim price As Double = Double.Parse(line("NETTOPRIS").Replace(".", ","))
			Dim discount As Double = Double.Parse(line("BRUTTOPRIS").Replace(".", ","))

			' A trailing EOF marker row with no unit, no name and zero prices is skipped without
			' being counted.
			If artnr = "EOF" And String.IsNullOrEmpty(enhet) And String.IsNullOrEmpty(benamning) And price = 0 And discount = 0 Then
				Continue For
			End If

			If Not artnr = "" Then
				If Not unitcash.ContainsKey(enhet) Then
					AddUnitToCash(unitcash, enhet, articleUnitPropperty)
				End If

				Dim articleExists As Boolean
				Dim articleId As Integer

				articleId = GetArticleId(artnr, articleNumberPrefix, articleSupplierValue, articleId, articleExists)

				If articleExists Then
					UpdateArticle(discount, unitcash, enhet, articleId, benamning, price, purchaseArt, articleSupplierValue, artnr)
				Else
					AddArticle(discount, artnr, unitcash, enhet, articleNumberPrefix, articleSupplierValue, benamning, price, purchaseArt)
				End If

				conn.Close()
			End If

			counter = counter + 1

			UpdateSyncTime(rs1("id"))
		Next
		UpdateSyncStatistics(total, counter, rs1("id"))
	End Sub

	''' <summary>
	''' Reads every line of the discount file, or returns an empty list when rs1's str_parameter2 is
	''' empty; the check is made on the configuration value, not on the argument. fileEncoding
	''' defaults to Encoding.Default.
	''' </summary>
	Private Function GetFileDiscountLines(discountFile As Object, Optional fileEncoding As Encoding = Nothing) As List(Of String)
		If fileEncoding Is Nothing Then fileEncoding = Encoding.Default
		Dim discountlines As List(Of String) = New List(Of String)
		If rs1("str_parameter2") <> "" Then
			discountlines = File.ReadAllLines(discountFile, fileEncoding).ToList
		End If

		Return discountlines
	End Function

	''' <summary>
	''' Reads every line of the price file, or returns an empty list when rs1's str_parameter1 is
	''' empty; the check is made on the configuration value, not on the argument. fileEncoding
	''' defaults to Encoding.Default.
	''' </summary>
	Private Function GetFilePriceLines(priceFile As Object, Optional fileEncoding As Encoding = Nothing) As List(Of String)
		If fileEncoding Is Nothing Then fileEncoding = Encoding.Default
		Dim pricelines As List(Of String) = New List(Of String)
		If rs1("str_parameter1") <> "" Then
			pricelines = File.ReadAllLines(priceFile, fileEncoding).ToList
		End If

		Return pricelines
	End Function

	''' <summary>
	''' Looks the article up by prefix plus article number within the supplier. When no row matches,
	''' ExecuteScalar returns Nothing, which converts to 0, so articleExists becomes False. This
	''' opens conn and leaves it open, because AddArticle and UpdateArticle run on that open
	''' connection and the caller closes it afterwards. On an error the failure is logged, conn is
	''' closed, articleExists is False and 0 is returned.
	''' </summary>
	Private Function GetArticleId(artnr As String, articleNumberPrefix As String, articleSupplierValue As Object, articleId As Integer, ByRef articleExists As Boolean) As Integer
		Try
			Dim selectArticle As String = "select id from article where str_no = @str_no and int_supplier = @int_supplier"

			conn.Open()

			Dim cmd4 As New SqlCommand(selectArticle, conn)
			' The prefix is joined to the number, so the same supplier number under another prefix
			' counts as a different article.
			cmd4.Parameters.AddWithValue("@str_no", articleNumberPrefix & artnr)
			cmd4.Parameters.AddWithValue("@int_supplier", articleSupplierValue)

			articleId = cmd4.ExecuteScalar
			articleExists = articleId <> 0
		Catch ex As System.Exception
			log("search article")
			articleId = 0
			articleExists = False
			conn.Close()
		End Try

		Return articleId
	End Function

	''' <summary>
	''' Writes one sale price into the supplier's imported price list, which is identified by 1000
	''' plus the supplier's int_no, e.g. supplier value 7 gives "1007". It finds the row for that
	''' list, article number and company, inserting it when absent and otherwise updating dec_price.
	''' It uses its own connection, so the module conn held open by AddArticle and UpdateArticle is
	''' not touched.
	''' </summary>
	Private Sub updatePricelistPrice(utpris As Double, artnr As String, articleSupplierValue As Object)

		' articleSupplierValue holds the Integer returned by GetArticleSupplierValue, so the
		' late-bound + adds numerically.
		Dim articleCompanyReadable = 1000 + articleSupplierValue

		Using conn = New SqlConnection(dsn)
			conn.Open()

			Dim cmd1 As New SqlCommand("select top 1 id from imported_price where str_no = @str_no and str_pricelist = @str_pricelist and int_company = @int_company", conn)
			' artnr arrives without the article number prefix, so price-list rows are keyed by the
			' supplier's own number while article rows carry the prefix.
			cmd1.Parameters.AddWithValue("@str_no", artnr)
			cmd1.Parameters.AddWithValue("@str_pricelist", CStr(articleCompanyReadable))
			cmd1.Parameters.AddWithValue("@int_company", rs1("int_company"))
			id = cmd1.ExecuteScalar

			If id Is Nothing Then
				Dim cmd3 As New SqlCommand("insert into imported_price (str_pricelist, str_no, dec_price, int_company, int_nodelete) values (@str_pricelist, @str_no, @dec_price, @int_company, 1)", conn)
				cmd3.Parameters.AddWithValue("@str_pricelist", CStr(articleCompanyReadable))
				cmd3.Parameters.AddWithValue("@str_no", artnr)
				cmd3.Parameters.AddWithValue("@dec_price", toSQLdec(utpris))
				cmd3.Parameters.AddWithValue("@int_company", toSQLint(rs1("int_company")))
				cmd3.ExecuteNonQuery()
			Else
				Dim cmd3 As New SqlCommand("update imported_price set dec_price = @dec_price where id = @id", conn)
				cmd3.Parameters.AddWithValue("@dec_price", toSQLdec(utpris))
				cmd3.Parameters.AddWithValue("@id", toSQLint(id))
				cmd3.ExecuteNonQuery()
			End If

			conn.Close()
		End Using
	End Sub

	''' <summary>
	''' Ensures one imported_pricelist row per supplier and company. It is numbered like
	''' updatePricelistPrice, 1000 plus the supplier's int_no, and named after the supplier's
	''' object_value name, or given an empty name when none is found. An existing row is left
	''' unchanged, and its own connection is opened and disposed here.
	''' </summary>
	Private Sub insertPricelistIfNotExists(articleSupplierValue As Object)

		' Assigning the sum to a String gives its decimal digits, e.g. "1007", the same text
		' updatePricelistPrice builds with CStr.
		Dim articleCompanyReadable As String = 1000 + articleSupplierValue

		Using conn = New SqlConnection(dsn)
			conn.Open()

			Dim cmd1 As New SqlCommand("select top 1 id from imported_pricelist where str_no = @str_no and int_company = @int_company", conn)
			cmd1.Parameters.AddWithValue("@str_no", articleCompanyReadable)
			cmd1.Parameters.AddWithValue("@int_company", rs1("int_company"))
			id = cmd1.ExecuteScalar

			If id Is Nothing Then
				Dim cmd2 As New SqlCommand("select top 1 object_value.str_name from object_value, object_property where int_no = @int_no and int_property = object_property.id and object_property.str_name = 'article_supplier'", conn)
				cmd2.Parameters.AddWithValue("@int_no", toSQLint(articleSupplierValue))
				Dim articleSupplierReadable = cmd2.ExecuteScalar
				Dim cmd3 As New SqlCommand("insert into imported_pricelist (int_company, str_no, str_name, int_nodelete) values (@int_company, @str_no, @str_name, 1)", conn)
				cmd3.Parameters.AddWithValue("@int_company", toSQLint(rs1("int_company")))
				cmd3.Parameters.AddWithValue("@str_no", articleCompanyReadable)
				cmd3.Parameters.AddWithValue("@str_name", If(articleSupplierReadable, ""))
				cmd3.ExecuteNonQuery()
			End If

			conn.Close()
		End Using

	End Sub
	''' <summary>
	''' Inserts a new article numbered prefix plus artnr for the supplier, with both prices, the
	''' unit id from unitcash and the badge, then records the sale price in the supplier's price
	''' list when str_parameter5 is "1". It runs on the module conn, which GetArticleId must have
	''' left open. Any error, including a unit name missing from unitcash, is logged as "insert
	''' article" and the row is not written.
	''' </summary>
	Private Sub AddArticle(utpris As Double,
						   artnr As String,
						   unitcash As Dictionary(Of String, String),
						   enhet As String,
						   articleNumberPrefix As String,
						   articleSupplierValue As Object,
						   benamning As String,
						   inpris As Double,
						   ean As String)

		Try
			Dim insert4 As String = "insert into article (str_no, str_name, int_unit, dec_pricebuy, dec_price, str_badge, int_producttype, time_created, int_deleted, int_type, int_category, int_flags, int_supplier)" &
									" values (@str_no, @str_name, @int_unit, @dec_pricebuy, @dec_price, @str_badge, @int_producttype, @time_created, @int_deleted, @int_type, @int_category, @int_flags, @int_supplier)"
			Dim cmd4 As New SqlCommand(insert4, conn)
			cmd4.Parameters.AddWithValue("@str_no", toSQLstr(articleNumberPrefix & artnr))
			cmd4.Parameters.AddWithValue("@str_name", benamning)
			cmd4.Parameters.AddWithValue("@int_unit", toSQLint(unitcash(enhet)))
			cmd4.Parameters.AddWithValue("@dec_pricebuy", toSQLdec(inpris))
			cmd4.Parameters.AddWithValue("@dec_price", toSQLdec(utpris))
			cmd4.Parameters.AddWithValue("@str_badge", ean)
			' New articles get product type 2, are not deleted, carry no flags, and take the
			' module's default type and category.
			cmd4.Parameters.AddWithValue("@int_producttype", 2)
			cmd4.Parameters.AddWithValue("@time_created", Now)
			cmd4.Parameters.AddWithValue("@int_deleted", 0)
			cmd4.Parameters.AddWithValue("@int_type", default_article_type)
			cmd4.Parameters.AddWithValue("@int_category", default_article_category)
			cmd4.Parameters.AddWithValue("@int_flags", 0)
			cmd4.Parameters.AddWithValue("@int_supplier", articleSupplierValue)
			cmd4.ExecuteNonQuery()

			' Reached only after a successful insert, because an insert error jumps to the Catch
			' first.
			If rs1("str_parameter5") = "1" Then
				updatePricelistPrice(utpris, artnr, articleSupplierValue)
			End If
		Catch ex As System.Exception

			log("insert article")
		End Try
	End Sub

	Private Sub AddArticles(articles As IEnumerable(Of JalraTor.Models.article))
		Using context = New JalraTor.Models.MelroroContext(dsn)
			Try
				context.article.AddRange(articles)
			Catch ex As Exception
				log("Error on adding batch articles")
			End Try
		End Using
	End Sub

	''' <summary>
	''' Overwrites name, unit, both prices and badge of an existing article by id and stamps
	''' time_modified; number, supplier, type and category stay unchanged. Like AddArticle, it needs
	''' conn already open, logs any error as "update article", and updates the price list when
	''' str_parameter5 is "1".
	''' </summary>
	Private Sub UpdateArticle(utpris As Double,
							  unitcash As Dictionary(Of String, String),
							  enhet As String,
							  articleId As Integer,
							  benamning As String,
							  inpris As Double,
							  ean As String,
							  articleSupplierValue As Object,
							  artnr As String)

		Try
			Dim sqlStr As String = "update article set str_name = @str_name, " &
								   " int_unit = @int_unit, " &
								   " dec_pricebuy = @dec_pricebuy, " &
								   " dec_price = @dec_price, " &
								   " str_badge = @str_badge, time_modified = @time_modified where id = @id"
			Dim cmd4 = New SqlCommand(sqlStr, conn)
			cmd4.Parameters.AddWithValue("@str_name", benamning)
			cmd4.Parameters.AddWithValue("@int_unit", toSQLint(unitcash(enhet)))
			cmd4.Parameters.AddWithValue("@dec_pricebuy", toSQLdec(inpris))
			cmd4.Parameters.AddWithValue("@dec_price", toSQLdec(utpris))
			cmd4.Parameters.AddWithValue("@str_badge", ean)
			cmd4.Parameters.AddWithValue("@time_modified", Now)
			cmd4.Parameters.AddWithValue("@id", articleId)
			cmd4.ExecuteNonQuery()

			If rs1("str_parameter5") = "1" Then
				updatePricelistPrice(utpris, artnr, articleSupplierValue)
			End If
		Catch ex As System.Exception
			log("update article")
		End Try
	End Sub

	''' <summary>
	''' Resolves a unit name to its int_no under the article_unit property and caches it in
	''' unitcash, creating the unit value when none exists. It opens and closes conn around each
	''' step, so conn must be closed on entry. On any error it only logs "unit" and caches nothing,
	''' so the next row with that unit tries again.
	''' </summary>
	Private Sub AddUnitToCash(unitcash As Dictionary(Of String, String), enhet As String, articleUnitPropperty As Object)
		Try

			' The unit is matched by its exact name.
			Dim unitstr = "select top 1 int_no from object_value where int_property = @int_property and str_name = @str_name"

			conn.Open()

			Dim cmd1 As New SqlCommand(unitstr, conn)
			cmd1.Parameters.AddWithValue("@int_property", toSQLint(articleUnitPropperty))
			cmd1.Parameters.AddWithValue("@str_name", enhet)

			Dim obj As Object = cmd1.ExecuteScalar

			conn.Close()

			If obj Is Nothing Then

				conn.Open()

				' The new int_no is the property's highest int_no plus one, e.g. 5 when units 1 to
				' 4 exist. SELECT @@IDENTITY returns the identity of the inserted row.
				Dim insert3 As String = "insert into object_value (int_property, int_no, str_name, str_cssclass, int_sort, str_parameter, str_access, time_created, str_icon, str_xmldata) values (@int_property, (select isnull(max(int_no), 0) + 1 as int_no from object_value where int_property = @int_property), @str_name, @str_cssclass, @int_sort, @str_parameter, @str_access, @time_created, @str_icon, @str_xmldata); SELECT @@IDENTITY FROM object_value"
				Dim cmd3 As New SqlCommand(insert3, conn)

				cmd3.Parameters.AddWithValue("@int_property", toSQLint(articleUnitPropperty))
				cmd3.Parameters.AddWithValue("@str_name", enhet)
				cmd3.Parameters.AddWithValue("@str_cssclass", "")
				cmd3.Parameters.AddWithValue("@int_sort", 0)
				cmd3.Parameters.AddWithValue("@str_parameter", "")
				cmd3.Parameters.AddWithValue("@str_access", "")
				cmd3.Parameters.AddWithValue("@time_created", Now)
				cmd3.Parameters.AddWithValue("@str_icon", "")
				cmd3.Parameters.AddWithValue("@str_xmldata", "")

				Dim id As Integer = cmd3.ExecuteScalar

				' Reads back the int_no that the insert computed, because the insert returns only
				' the row's identity.
				unitcash.Item(enhet) = New SqlCommand("select int_no from object_value where id = " & id, conn).ExecuteScalar

				conn.Close()
			Else
				unitcash.Item(enhet) = obj
			End If
		Catch ex As System.Exception
			log("unit")
		End Try
	End Sub

	''' <summary>
	''' Finds the int_no of the supplier value named articleSupplierName under the article_supplier
	''' property, creating it with the next free int_no when absent. Unlike AddUnitToCash it does
	''' not open conn: the caller must pass an open connection, and conn is closed before returning.
	''' The result is converted with CInt.
	''' </summary>
	Private Function GetArticleSupplierValue(articleSupplierProperty As Object, articleSupplierName As String) As Object
		Dim articleSupplierQuery As String = "select int_no from object_value where str_name = @str_name and int_property = @int_property"

		Dim cmd1 As New SqlCommand(articleSupplierQuery, conn)

		cmd1.Parameters.AddWithValue("@str_name", articleSupplierName)
		cmd1.Parameters.AddWithValue("@int_property", articleSupplierProperty)

		Dim obj As Object = cmd1.ExecuteScalar

		If obj Is Nothing Then
			' The new supplier gets the property's highest int_no plus one, computed inside the
			' insert; SELECT @@IDENTITY returns the identity of the inserted row.
			Dim insert1 As String = "insert into object_value (int_property, int_no, str_name, str_cssclass, int_sort, str_parameter, str_access, time_created, str_icon, str_xmldata) values (@int_property, (select isnull(max(int_no), 0) + 1 as int_no from object_value where int_property = @int_property), @str_name, @str_cssclass, @int_sort, @str_parameter, @str_access, @time_created, @str_icon, @str_xmldata); SELECT @@IDENTITY FROM object_value"
			Dim cmd2 As New SqlCommand(insert1, conn)

			cmd2.Parameters.AddWithValue("@int_property", toSQLint(articleSupplierProperty))
			cmd2.Parameters.AddWithValue("@str_name", articleSupplierName)
			cmd2.Parameters.AddWithValue("@str_cssclass", "")
			cmd2.Parameters.AddWithValue("@int_sort", 0)
			cmd2.Parameters.AddWithValue("@str_parameter", "")
			cmd2.Parameters.AddWithValue("@str_access", "")
			cmd2.Parameters.AddWithValue("@time_created", Now)
			cmd2.Parameters.AddWithValue("@str_icon", "")
			cmd2.Parameters.AddWithValue("@str_xmldata", "")

			Dim cmdtext = cmd2.CommandText

			Dim id As Integer = cmd2.ExecuteScalar

			' Reads back the computed int_no through the returned identity, as AddUnitToCash does.
			obj = New SqlCommand("select int_no from object_value where id = " & id, conn).ExecuteScalar
		End If

		conn.Close()

		Return CInt(obj)
	End Function
End Module
