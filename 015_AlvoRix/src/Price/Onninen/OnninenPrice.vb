' Parses semicolon-separated supplier price lines into two record types and computes a customer
' price from them. OnninenBasePrice holds an article's list price and pack data.
' OnninenArticleDiscount holds either a net price for one article or up to three percentages for a
' discount group. CalculateDiscount takes a base price row and returns the list price, the net
' price or the compounded discount price, depending on which key matches. Both parsing
' constructors wrap any failure, such as too few fields or an unparsable number, in a new
' exception that carries the cause as its inner exception.
Imports JalraTor
Imports System.Net.Mail
Imports System.ComponentModel

Namespace Price.Onninen

Public Class OnninenArticleDiscount
    Public Property ArticleNumber As String
    Public Property DiscountGroup As String
    Public Property DiscountGroupName As String
    Public Property Discount As Double?
    Public Property Discount2 As Double?
    Public Property Discount3 As Double?
    Public Property NetPrice As Double?
    Public Property ExpiryDate As String

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Expects at least eight fields; a shorter line fails on indexing and is rethrown wrapped by
    ''' the Catch. CDbl follows the current culture's number format.
    ''' </summary>
    Public Sub New(line As String)
        Try
            Dim values = line.Split(";")

            ArticleNumber = values(0)
            DiscountGroup = values(1)
            DiscountGroupName = values(2)
            Dim discountString = values(3)
            ' A blank field or ",00" becomes Nothing, and CDbl turns Nothing into 0. So each
            ' amount set by this constructor holds a number, never Nothing, and the same holds for
            ' the three fields below.
            If discountString = "" Or discountString = ",00" Then
                discountString = Nothing
            End If
            Discount = CDbl(discountString)
            Dim discount2String = values(4)
            If discount2String = "" Or discount2String = ",00" Then
                discount2String = Nothing
            End If
            Discount2 = CDbl(discount2String)
            Dim discount3String = values(5)
            If discount3String = "" Or discount3String = ",00" Then
                discount3String = Nothing
            End If
            Discount3 = CDbl(discount3String)
            Dim netPriceString = values(6)
            If netPriceString = "" Or netPriceString = ",00" Then
                netPriceString = Nothing
            End If
            NetPrice = CDbl(netPriceString)
            ' The expiry is kept as the raw field text and is not parsed.
            ExpiryDate = values(7)
        Catch ex As Exception
            Throw New Exception("Error parsing price line to OnninenArticleDiscount", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Without a match on either key, the base price is returned unchanged. An empty ArticleNumber
    ''' or DiscountGroup on this row turns that key off.
    ''' </summary>
    Public Function CalculateDiscount(basePrice As OnninenBasePrice) As Double
        Dim price = basePrice.Price

        ' A matching article number replaces the list price with NetPrice.
        If ArticleNumber <> "" AndAlso basePrice.ArticleNumber = ArticleNumber Then
            price = NetPrice
        End If
        ' The group branch starts again from basePrice.Price, so when both keys match, the group
        ' discount replaces the net price. For example, list price 200 and Discount 10 give 200 ×
        ' (1 − 0.10) = 180.
        If DiscountGroup <> "" AndAlso basePrice.DiscountGroup = DiscountGroup Then
            Dim curPrice = basePrice.Price
            Dim curPercentage = Discount / 100
            Dim multiplier = 1 - curPercentage
            price = curPrice * multiplier

            ' Each further percentage is applied to the already discounted price, so the
            ' percentages compound. With Discount2 15 the result is 180 × 0.85 = 153.
            If Discount2 IsNot Nothing AndAlso Discount2 > 0 Then
                Dim curPrice2 = price
                Dim curPercentage2 = Discount2 / 100
                Dim multiplier2 = 1 - curPercentage2
                price = curPrice2 * multiplier2
            End If

            ' Discount3 compounds on top of Discount2, so Discount3 5 gives 153 × (1 − 0.05) =
            ' 145.35. A percentage that is zero or missing is skipped.
            If Discount3 IsNot Nothing AndAlso Discount3 > 0 Then
                Dim curPrice3 = price
                Dim curPercentage3 = Discount3 / 100
                Dim multiplier3 = 1 - curPercentage3
                price = curPrice3 * multiplier3
            End If
        End If

        Return price
    End Function
End Class

Public Class OnninenBasePrice
    Public Property ArticleNumber As String
    Public Property DiscountGroup As String
    Public Property ProductGroup As String
    Public Property Name As String
    Public Property Price As Double
    Public Property Unit As String
    ''' <summary>
    ''' DisplayName gives these properties the Swedish captions that data binding and grids show in
    ''' place of the property name.
    ''' </summary>
    <DisplayName("Förpackstorlek A")>
    Public Property MinOrderSize As Double
    <DisplayName("Förpackstorlek B")>
    Public Property NumberOfArticlesPerOrderUnit As Double
    <DisplayName("Affärsenhet")>
    Public Property BusinessUnit As String
    Public Property StructureCode As String
    Public Property DiscontinuedArticle As String
    Public Property PriceCode As String
    Public Property EanCode As String
    Public Property StockArticle As String
    Public Property ReplacesArticle As String
    Public Property ProductLink As String

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Expects at least sixteen fields, since ProductLink is values(15). A blank price or pack
    ''' field becomes 0 through CDbl of Nothing, and any failure is rethrown wrapped.
    ''' </summary>
    Public Sub New(line As String)
        Try
            Dim values = line.Split(";")

            ArticleNumber = values(0)
            DiscountGroup = values(1)
            ProductGroup = values(2)
            Name = values(3)
            Dim priceString = values(4)
            If priceString = "" Then
                priceString = Nothing
            End If
            Price = CDbl(priceString)
            Unit = values(5)
            Dim minOrderSizeString = values(6)
            If minOrderSizeString = "" Then
                minOrderSizeString = Nothing
            End If
            MinOrderSize = CDbl(minOrderSizeString)
            Dim numberOfArticlesPerOrderUnitString = values(7)
            If numberOfArticlesPerOrderUnitString = "" Then
                numberOfArticlesPerOrderUnitString = Nothing
            End If
            NumberOfArticlesPerOrderUnit = CDbl(numberOfArticlesPerOrderUnitString)
            BusinessUnit = values(8)
            StructureCode = values(9)
            DiscontinuedArticle = values(10)
            PriceCode = values(11)
            EanCode = values(12)
            StockArticle = values(13)
            ReplacesArticle = values(14)
            ProductLink = values(15)

        Catch ex As Exception
            Throw New Exception("Error parsing price line to OnninenBasePrice", ex)
        End Try
    End Sub
End Class
End Namespace
