' The wholesalers' EDIFACT invoice lines as 001 parses them into edinote_line rows.
Public Class EdiTests

    Public Sub New()
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("sv-SE")
    End Sub

    Private Shared Function Segments(ParamArray lines As String()) As List(Of String())
        ' Each segment is split on "+" only; the ":" components stay inside each element for Parse
        ' to take apart.
        Return lines.Select(Function(l) l.Split("+"c)).ToList()
    End Function

    <Fact>
    Public Sub AhlsellLineGivesArticleQuantityUnitAndPrice()
        Dim row = MelroroEdiImport.EdiRow.Create(MelroroEdiImport.EdiSupplier.Ahlsell)
        ' Of the two QTY segments, the one qualified 21 sets the quantity and unit, 10 MTR; the
        ' point in 12.50 is read as a decimal mark even though the culture is Swedish.
        row.Parse(Segments("LIN+1++5012345:SA", "PIA+5+5012345:SA", "IMD+F++:::Kabel EKK 3x1,5", "QTY+47:99:ST", "QTY+21:10:MTR", "PRI+AAA:12.50"))
        Assert.Equal("5012345", row.ArtNo)
        Assert.Equal("Kabel EKK 3x1,5", row.Description)
        Assert.Equal(10.0, row.Qty)
        Assert.Equal("MTR", row.Unit)
        Assert.Equal(12.5, row.Pricebuy)
    End Sub

    <Fact>
    Public Sub SolarLineSkipsShortSegments()
        Dim row = MelroroEdiImport.EdiRow.Create(MelroroEdiImport.EdiSupplier.Solar)
        ' Segments that are cut short leave the article number and unit empty instead of failing.
        row.Parse(Segments("LIN+1", "PIA+5", "IMD+F", "QTY+21:4", "PRI+AAA:7.25"))
        Assert.Equal("", row.ArtNo)
        Assert.Equal(4.0, row.Qty)
        Assert.Equal("", row.Unit)
        Assert.Equal(7.25, row.Pricebuy)
    End Sub

End Class
