' Holds one Selga price row, built either from a semicolon-separated line or from an EIO article;
' purchase price starts at 0 for the importer to fill.
Namespace Price.Selga
Public Class SelgaArticle
    Public Property ArtNr As String
    Public Property Benamning As String
    Public Property Enhet As String
    Public Property Ean As String
    Public Property Utpris As Double
    Public Property Inpris As Double
    Public Property Materialklass As String

    Public Sub New(ByVal s As String)
        Dim sel() As String

        ' Needs at least five fields (number, name, unit, class, price) or the indexing throws;
        ' CDbl parses the price with the current culture.
        sel = Split(s, ";")

        Me.ArtNr = sel(0)
        Me.Benamning = sel(1)
        Me.Enhet = sel(2)
        Me.Ean = ""
        Me.Materialklass = sel(3)
        Me.Utpris = CDbl(sel(4))
        Me.Inpris = 0
    End Sub

    Public Sub New(eioArticle As Eio.Article)
        Me.ArtNr = eioArticle.Name.ENumber.Trim
        Me.Benamning = eioArticle.Name.Name.Trim
        Me.Enhet = "st"
        Me.Ean = ""
        ' EIO prices are in hundredths: VendorPrice "12550" gives 125.50. Only the first price
        ' list entry is used, and the unit is fixed to "st".
        Me.Utpris = Double.Parse(eioArticle.PriceList.First.VendorPrice.Trim) / 100
        Me.Inpris = 0
        Me.Materialklass = eioArticle.PriceList.First.DiscountCode.Trim
    End Sub

End Class
End Namespace
