' Builds a price-list article either from a fixed-width text record or from an Eio.Article,
' mapping both onto the same fields, with prices given in hundredths.
Namespace Price.Ahlsell
    Public Class AhlsellArticle
        Public Property ArtNr As String
        Public Property Benamning As String
        Public Property Enhet As String
        Public Property Ean As String
        Public Property Utpris As Double
        Public Property Inpris As Double
        Public Property Materialklass As String

        Public Sub New(s As String)
            ' Fixed-width layout (1-based): article number in columns 1-20, price 21-32, class
            ' 33-38, unit 39-41, name 43-102.
            ArtNr = Trim(Left(s, 20))

            Benamning = Trim(Mid(s, 43, 60))
            Enhet = Trim(Mid(s, 39, 3))
            Ean = ""
            ' A price field of 000000012550 parses to 12550, which gives 125.5.
            Utpris = Double.Parse(Mid(s, 21, 12)) / 100
            Inpris = 0
            Materialklass = Mid(s, 33, 6)

        End Sub


        Public Sub New(eioArticle As Eio.Article)
            ArtNr = eioArticle.Name.ENumber.Trim()
            Benamning = eioArticle.Name.Name.Trim()
            Enhet = "st"
            Ean = ""
            Utpris = Double.Parse(eioArticle.PriceList.First().VendorPrice.Trim()) / 100
            Inpris = 0
            Materialklass = eioArticle.PriceList.First().DiscountCode.Trim()
        End Sub

    End Class
End Namespace
