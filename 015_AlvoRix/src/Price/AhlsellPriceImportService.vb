' Imports an Ahlsell price list into the article register. It reads either an EIO file or a text
' file with one article per line, plus a fixed-width discount file, with the paths taken from the
' sync configuration. Execute first resolves the unit and supplier property objects, builds the
' article list, then walks it once. Each article gets a purchase price from its material class
' discount and is then updated if found by number, or added otherwise. Two dictionaries live only
' for the call and cache discounts per material class and units per unit name, so each class and
' unit is resolved once.
Imports System.Text
Imports System.IO
Imports JalraTor

Namespace Price
''' <summary>
''' Handles import for ahlsell.
''' </summary>
Public Class AhlsellPriceImportService
    Inherits PriceImportService

    Private _PriceFile As String
    Public Property PriceFile() As String
        Get
            Return _PriceFile
        End Get
        Set(ByVal value As String)
            _PriceFile = value
        End Set
    End Property

    Private _DiscountFile As String
    Public Property DiscountFile() As String
        Get
            Return _DiscountFile
        End Get
        Set(ByVal value As String)
            _DiscountFile = value
        End Set
    End Property

    Private _ArticleSupplierName As String
    Public Property ArticleSupplierName() As String
        Get
            Return _ArticleSupplierName
        End Get
        Set(ByVal value As String)
            _ArticleSupplierName = value
        End Set
    End Property

    Private _ArticleNumberPrefix As String
    Public Property ArticleNumberPrefix() As String
        Get
            Return _ArticleNumberPrefix
        End Get
        Set(ByVal value As String)
            _ArticleNumberPrefix = value
        End Set
    End Property

    ''' <summary>
    ''' Maps the four generic string parameters of the sync config: 1 is the price file path, 2 the
    ''' discount file path, 3 the article number prefix and 4 the supplier name.
    ''' </summary>
    Public Sub New(ByVal syncConfig As external_sync_config)
        Me.SyncConfig = syncConfig
        PriceFile = syncConfig.str_parameter1
        DiscountFile = syncConfig.str_parameter2
        ArticleNumberPrefix = syncConfig.str_parameter3
        ArticleSupplierName = syncConfig.str_parameter4
    End Sub

    Public Overrides Function Execute() As Boolean
        Dim DiscountDictionary As New Dictionary(Of String, String)
        Dim unitsCash As New Dictionary(Of String, String)

        ' VB string equality treats Nothing as empty, so an unset parameter also falls back to the
        ' default supplier name.
        If ArticleSupplierName = "" Then
            ArticleSupplierName = "Ahlsell"
        End If

        ' GET SUPPLIER PROPERTIES AND VALUE OBJECT
        Dim unitProperty As object_property
        Dim supplierProperty As object_property
        Dim articleSuppliertValue As Object

        ' The context serves only these lookups and is disposed before the long article loop; a
        ' missing property row leaves its variable Nothing, and that is passed on as is.
        Using ctx As New JalraTor.Models.MelroroContext(Dsn)
            unitProperty = ctx.object_property.FirstOrDefault(Function(op) op.str_name = "article_unit")
            supplierProperty = ctx.object_property.FirstOrDefault(Function(op) op.str_name = "article_supplier")
            articleSuppliertValue = GetArticleSupplierValue(supplierProperty, ArticleSupplierName)
        End Using


        'LOAD PRICE LIST FILE

        Dim msgs As New List(Of String)

        Dim products As New List(Of Ahlsell.AhlsellArticle)

        ' EIO detection picks the parser; any other file is read as one article per non-blank
        ' line.
        If Eio.EioParser.IsEioFile(PriceFile) Then
            'PARSE EIO FILE
            Dim eioParser As New Eio.EioParser(PriceFile)
            Dim eioArticles = eioParser.GetArticleItterator(Eio.VendorCode.Ahlsell)
            ' An exception mid-iteration is logged and ends parsing, but articles already added
            ' stay in products and are still imported.
            Try
                Dim eioArticleCount As New List(Of Eio.Article)
                For Each eioArticle In eioArticles
                    products.Add(New Ahlsell.AhlsellArticle(eioArticle))
                    eioArticleCount.Add(eioArticle)
                Next

            Catch ex As Exception
                Me.Log(String.Format("Error on parsing eio price list {0} - {1}", ex.Message, ex.StackTrace))
            End Try
        Else
            'PARSE CSV FILE
            Dim lines_ = File.ReadAllLines(PriceFile, Encoding.Default)
            products = (From s In lines_
                             Where s <> ""
                             Select New Ahlsell.AhlsellArticle(s)).ToList
        End If

        'LOAD DISCOUNT FILE
        Dim posDisc As List(Of String) = File.ReadAllLines(DiscountFile, Encoding.Default).ToList

        'Extract discount materialklasser from discount price list.
        Log(String.Format("Discount materialklasser: {0}", String.Join(", ", posDisc.Select(Function(line) Mid(line, 25, 3)).ToArray)))

        ' length and iter feed UpdateSyncStatistics before each article; iter counts every
        ' article, including those without a number that are skipped.
        Dim length As Integer = products.Count
        Dim iter As Integer = 0
        For Each prod As Ahlsell.AhlsellArticle In products
            UpdateSyncStatistics(length, iter, SyncConfig)

            'IF TOTAL ROW- CASH TOTAL VALUE AND RECORD TO DICTIONARY
            Try
                ' Each material class is searched in the discount file only once. The class is
                ' read from columns 19-24 of a row and the discount from columns 25-28; when
                ' several rows match, the last one wins, and no match stores "0".
                Dim mk As String = prod.Materialklass.Trim
                If Not DiscountDictionary.ContainsKey(mk) Then
                    DiscountDictionary(mk) = ""
                    'Loop through materialklasser to find a match between article materialklass and the materialklasser.
                    For Each rowDisc As String In posDisc
                        If rowDisc <> "" Then
                            If Mid(rowDisc, 19, 6).Trim = mk Then
                                DiscountDictionary(mk) = Mid(rowDisc, 25, 4)
                            End If
                        End If
                    Next

                    ' If the materialklass wasn't available in discount list set discount to 0.
                    If DiscountDictionary(mk) = "" Then
                        DiscountDictionary(mk) = CStr(0)
                    End If
                End If

                If prod.Utpris.Equals(0) = False Then
                    ' The discount is in thousandths: Utpris 200 with discount "0350" gives 200 *
                    ' (1 - 350/1000) = 130.00. A non-numeric discount makes CDbl throw, and the
                    ' catch logs it and leaves Inpris as it was.
                    prod.Inpris = Math.Round(prod.Utpris * (1 - CDbl(DiscountDictionary(mk)) / 1000), 2)
                End If
            Catch ex As Exception
                Log("discountcash")
            End Try

            'GET ARTICLE ID
            If prod.ArtNr <> "" Then
                'Article has number

                If Not unitsCash.ContainsKey(prod.Enhet) Then
                    ' Each distinct unit name is resolved once per run and then reused from
                    ' unitsCash.
                    AddUnitToCash(unitsCash, prod.Enhet, unitProperty)
                End If

                Dim articleExist As Boolean
                Dim articleId As Integer

                ' After the lookup by number, prefix and supplier value, articleExist decides
                ' between updating the found row and adding a new one.
                articleId = GetArticleId(prod.ArtNr, ArticleNumberPrefix, articleSuppliertValue, articleId, articleExist)

                'If article exist 
                If articleExist Then
                    UpdateArticle(prod.Utpris, unitsCash, prod.Enhet, articleId, prod.Benamning, prod.Inpris, prod.Ean)
                Else
                    AddArticle(prod.Utpris, prod.ArtNr, unitsCash, prod.Enhet, ArticleNumberPrefix, articleSuppliertValue, prod.Benamning, prod.Inpris, prod.Ean)
                End If

            End If

            iter += 1
            ' Sync time is stamped after every article, not only at the end of the run.
            UpdateSyncTime(SyncConfig)
        Next

        ' Reached whenever the loop ends; errors reading the price or discount file are not caught
        ' here and reach the caller.
        Return True
    End Function
End Class
End Namespace
