' Holds one Solar price row, built from a semicolon-separated line or an EIO article, with
' purchase price starting at 0 and EAN always empty.
Namespace Price.Solar
Public Class SolarArticle
    Public Property ArtNr As String
    Public Property Benamning As String
    Public Property Enhet As String
    Public Property Ean As String
    Public Property Utpris As Double
    Public Property Inpris As Double
    Public Property Materialklass As String


    Public Sub New(ByVal s As String)
        Dim sel() As String

        sel = Split(s, ";")
        ' Lines with fewer than seven fields leave every property at its default (Nothing or 0)
        ' instead of throwing; fields 0 and 2 are never read.
        If sel.Length >= 7 Then
            Me.ArtNr = sel(1)
            Me.Benamning = sel(3)
            Me.Enhet = sel(5)
            Me.Ean = ""
            Me.Materialklass = sel(4)
            Me.Utpris = Double.Parse(sel(6))
            Me.Inpris = 0
        End If
    End Sub

    Public Sub New(eioArticle As Eio.Article)
        Me.ArtNr = eioArticle.Name.ENumber.Trim
        Me.Benamning = eioArticle.Name.Name.Trim
        Me.Enhet = "st"
        Me.Ean = ""
        ' EIO prices are in hundredths, so "4990" becomes 49.90, taken from the first price list
        ' entry; the unit is fixed to "st".
        Me.Utpris = Double.Parse(eioArticle.PriceList.First.VendorPrice.Trim) / 100
        Me.Inpris = 0
        Me.Materialklass = eioArticle.PriceList.First.DiscountCode.Trim
    End Sub
End Class
End Namespace
