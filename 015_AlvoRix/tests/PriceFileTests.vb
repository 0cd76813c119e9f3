Imports AlvoRix.Price
Imports AlvoRix.Price.Eio

Public Class PriceFileTests
    Inherits SwedishCulture

    <Fact>
    Public Sub Eio_file_is_read_into_its_post_types()
        ' IsEioFile accepts the EIO sample and rejects the Selga one.
        Assert.True(EioParser.IsEioFile(DataFile("eio.txt")))
        Assert.False(EioParser.IsEioFile(DataFile("selga.txt")))

        Dim posts = New EioParser(DataFile("eio.txt")).Parse()

        ' Posts come back in file order. A post of no known kind stays in the list with type None
        ' rather than being dropped.
        Assert.Equal({PostType.StartPost, PostType.NamePost, PostType.PricePost, PostType.PricePost, PostType.None,
                      PostType.NamePost, PostType.PricePost, PostType.NamePost, PostType.PricePost, PostType.EndPost},
                     posts.Select(Function(p) p.Posttype).ToArray())
        Dim name = CType(posts(1), EioNamePost)
        Assert.Equal("1234567", name.ENumber)
        Assert.Equal("Kabel EKK 3x1,5", name.Name.Trim())
        Dim price = CType(posts(2), EioPricePost)
        Assert.Equal("02", price.VendorCode)
        ' VendorPrice stays raw fixed-width text with its leading zeros; only the article classes
        ' turn it into a number.
        Assert.Equal("00012500", price.VendorPrice)
        Assert.Equal("MK1001", price.DiscountCode)
    End Sub

    <Fact>
    Public Sub Eio_articles_carry_only_the_chosen_vendors_prices()
        ' The iterator pairs each name post with its price posts and keeps only articles that have
        ' a price from the chosen vendor.
        Dim ahlsell = New EioParser(DataFile("eio.txt")).GetArticleItterator(VendorCode.Ahlsell).ToList()
        ' The middle article has no Ahlsell price and is left out.
        Assert.Equal({"1234567", "1234569"}, ahlsell.Select(Function(a) a.Name.ENumber).ToArray())
        Dim first = New Ahlsell.AhlsellArticle(ahlsell(0))
        ' Worked: the raw price 00012500 becomes 125.0, so the last two digits are read as
        ' decimals.
        Assert.Equal(125.0, first.Utpris)
        Assert.Equal("MK1001", first.Materialklass)
        ' Any vendor's article class can read an EIO article; here the Selga class reads the third
        ' article's price as 3.45.
        Assert.Equal(3.45, New Selga.SelgaArticle(ahlsell(1)).Utpris)

        ' The last article has no Elektroskandia price: it is left out too, so every article
        ' handed on has a price.
        Dim scandia = New EioParser(DataFile("eio.txt")).GetArticleItterator(VendorCode.ElektroskandiaThreeSevenTwo).ToList()
        Assert.Equal({"1234567", "1234568"}, scandia.Select(Function(a) a.Name.ENumber).ToArray())
        Dim es = New Elektroskandia.ElektroskandiaArticle(scandia(1))
        ' The middle article, which has no Ahlsell price, gets 50.0 from its Elektroskandia price
        ' post.
        Assert.Equal(50.0, es.Utpris)
        Assert.Equal("ES2002", es.Materialklass)
        Assert.Equal("st", New Solar.SolarArticle(scandia(0)).Enhet)
    End Sub

    <Fact>
    Public Sub Fixed_width_lines_of_Ahlsell_and_Elektroskandia()
        ' Each fixed-width line is parsed into its own article. The second line's price of 9.95
        ' shows that decimals are kept.
        Dim ahl = DataLines("ahlsell.txt").Select(Function(l) New Ahlsell.AhlsellArticle(l)).ToList()
        Assert.Equal("AHL-100", ahl(0).ArtNr)
        Assert.Equal(123.5, ahl(0).Utpris)
        Assert.Equal("MK1234", ahl(0).Materialklass)
        Assert.Equal("ST", ahl(0).Enhet)
        Assert.Equal("Kabel EKK 3x1,5 100m", ahl(0).Benamning)
        Assert.Equal(9.95, ahl(1).Utpris)

        Dim es = DataLines("elektroskandia.txt").Select(Function(l) New Elektroskandia.ElektroskandiaArticle(l)).ToList()
        ' The leading E is dropped from the article number.
        Assert.Equal("1234567", es(0).ArtNr)
        Assert.Equal("Kabel EKK 3x1,5", es(0).Benamning)
        Assert.Equal(125.5, es(0).Utpris)
        Assert.Equal("A12", es(0).Materialklass)
        Assert.Equal("2345678", es(1).ArtNr)
        Assert.Equal(9.9, es(1).Utpris)
    End Sub

    <Fact>
    Public Sub Semicolon_lines_of_Selga_and_Solar_use_comma_decimals()
        ' These prices are written with a decimal comma in the files and come out as 123.45 and
        ' 9.9.
        Dim selga = DataLines("selga.txt").Select(Function(l) New Selga.SelgaArticle(l)).ToList()
        Assert.Equal("SEL-1", selga(0).ArtNr)
        Assert.Equal("G12", selga(0).Materialklass)
        Assert.Equal(123.45, selga(0).Utpris)
        Assert.Equal(9.9, selga(1).Utpris)

        Dim solar = DataLines("solar.txt").Select(Function(l) New Solar.SolarArticle(l)).ToList()
        Assert.Equal("SOL-1", solar(0).ArtNr)
        Assert.Equal("Kabel EKK", solar(0).Benamning)
        Assert.Equal("K55", solar(0).Materialklass)
        Assert.Equal("m", solar(0).Enhet)
        Assert.Equal(45.5, solar(0).Utpris)
        ' A row of fewer than seven fields gives an empty article.
        Assert.Null(solar(1).ArtNr)
    End Sub

    <Fact>
    Public Sub Carpings_base_prices_and_discounts()
        ' Each base price line gives article number, name, unit, price, article group and net
        ' price code.
        Dim basePrices = DataLines("carpings_baspris.txt").Select(Function(l) New Carpings.CarpingsBasePrice(l)).ToList()
        Assert.Equal("CP-1", basePrices(0).ArticleNumber)
        Assert.Equal("Kopparror 15mm", basePrices(0).ArticleName)
        Assert.Equal("M", basePrices(0).Unit)
        Assert.Equal(2500, basePrices(0).Price)
        Assert.Equal("RORA", basePrices(0).ArticleGroup)
        Assert.Equal(1, basePrices(0).NetPriceCode)

        Dim discounts = DataLines("carpings_rabatt.txt").Select(Function(l) New Carpings.CarpingsArticleDiscount(l)).ToList()
        Assert.Equal("RORA", discounts(0).ArticleGroup)
        Assert.Equal(15, discounts(0).Discount)
        ' A group discount line names no article, so ArticleNumber stays Nothing and NetPrice is
        ' 0.
        Assert.Null(discounts(0).ArticleNumber)
        Assert.Equal(0, discounts(0).NetPrice)
        ' An article discount line instead carries a customer number and a net price of 350.
        Assert.Equal("CP-2", discounts(1).ArticleNumber)
        Assert.Equal("K100", discounts(1).CustomerNumber)
        Assert.Equal(350, discounts(1).NetPrice)

        ' An article number padded to 44 characters, followed by a price field containing a
        ' letter, makes parsing throw. The message contains CapingsBasePrice as the code spells
        ' it.
        Dim ex = Assert.Throws(Of Exception)(Function() New Carpings.CarpingsBasePrice("CP-3".PadRight(44) & "   x4,50"))
        Assert.Contains("CapingsBasePrice", ex.Message)
    End Sub

    <Fact>
    Public Sub Onninen_discount_takes_net_price_or_group_percentage()
        Dim basePrices = DataLines("onninen_baspris.txt").Select(Function(l) New Onninen.OnninenBasePrice(l)).ToList()
        ' The first base price is 200 and carries an EAN code; the second comes 10 articles per
        ' order unit.
        Assert.Equal(200.0, basePrices(0).Price)
        Assert.Equal("7310000000011", basePrices(0).EanCode)
        Assert.Equal(10.0, basePrices(1).NumberOfArticlesPerOrderUnit)

        Dim discounts = DataLines("onninen_rabatt.txt").Select(Function(l) New Onninen.OnninenArticleDiscount(l)).ToList()
        ' An article line gives its net price.
        Assert.Equal(150.0, discounts(0).CalculateDiscount(basePrices(0)))
        ' A group line: the percentages compound, 200 less 10 % less 15 %.
        Assert.Equal(153.0, discounts(1).CalculateDiscount(basePrices(0)), 6)
        ' A line for another group leaves the base price.
        Assert.Equal(50.0, discounts(1).CalculateDiscount(basePrices(1)))
        ' A group line with no percentage: 0 % off.
        Assert.Equal(50.0, discounts(2).CalculateDiscount(basePrices(1)))

        ' A line with only an article number and one other field is rejected with an Exception.
        Assert.Throws(Of Exception)(Function() New Onninen.OnninenArticleDiscount("ON-1;R10"))
    End Sub

End Class
