' Plain data holder for one Lundagrossisten article with its quantity, net and gross prices;
' nothing here fills or checks it.
Namespace Price.Lundagrossisten
Public Class Article
    Public Property Rsk As Integer
    Public Property Artikelbenamning As String
    Public Property Mangdpris As Double
    Public Property Nettopris As Double
    Public Property Bruttopris As Double
    Public Property ForpEnh As String
    Public Property Lundanr As String
    Public Property ForpStl As String

End Class
End Namespace
