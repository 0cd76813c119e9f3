' Builds an Elektroskandia article either from a fixed-width line or from an EIO Article. In both
' cases the sale price is the parsed value divided by 100, and the purchase price is 0.
Imports AlvoRix.Price.Eio

Namespace Price.Elektroskandia
Public Class ElektroskandiaArticle

    Public Property ArtNr As String
    Public Property Benamning As String
    Public Property Enhet As String
    Public Property Ean As String
    Public Property Utpris As Double
    Public Property Inpris As Double
    Public Property Materialklass As String

    Public Sub New(s As String)
        ArtNr = Trim(Left(s, 8))
        ' A leading E in either case is stripped, so "E1234567" becomes "1234567".
        If UCase(Left(ArtNr, 1)) = "E" Then
            ArtNr = Mid(ArtNr, 2)
        End If
        Benamning = Trim(Mid(s, 9, 25))
        Enhet = Trim(Mid(s, 34, 2))
        Ean = ""
        Utpris = (Double.Parse(Mid(s, 57, 9).Trim()) / 100)
        Inpris = 0
        Materialklass = Mid(s, 53, 3)
    End Sub
    Public Sub New(eioArticle As Article)
        ArtNr = eioArticle.Name.ENumber.Trim
        Benamning = eioArticle.Name.Name.Trim
        Enhet = "st"
        Ean = ""
        ' Only the first price post is used, and Double.Parse follows the current culture; for
        ' example, "00012550" gives 125.5.
        Utpris = (Double.Parse(eioArticle.PriceList.First().VendorPrice.Trim()) / 100)
        Inpris = 0
        Materialklass = eioArticle.PriceList.First().DiscountCode.Trim
    End Sub

End Class
End Namespace
