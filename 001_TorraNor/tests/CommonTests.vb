' MelroroCommon's helpers, which every handler uses to build SQL and read feeds and files.
' The module keeps its settings in globals, so the tests of this assembly run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class CommonTests

    ''' <summary>
    ''' Each test gets a new instance, so every test runs under the Swedish culture that the
    ''' expected values assume.
    ''' </summary>
    Public Sub New()
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("sv-SE")
    End Sub

    <Fact>
    Public Sub SqlValuesAreQuotedAndCleaned()
        Assert.Equal("O''Brien", MelroroCommon.toSQLstr("O'Brien"))
        Assert.Equal("", MelroroCommon.toSQLstr(DBNull.Value))
        ' The point is dropped, not read as a decimal mark, so "12.50" keeps its digits as 1250.
        Assert.Equal(1250L, MelroroCommon.toSQLint("12.50"))
        ' The space between digit groups is removed and the minus sign kept, so "-1 234" gives
        ' -1234.
        Assert.Equal(-1234L, MelroroCommon.toSQLint("-1 234"))
        Assert.Equal(5L, MelroroCommon.toSQLint(5))
        Assert.Equal(123456L, MelroroCommon.toSQLint(123456))
        Assert.Equal(0, MelroroCommon.toSQLint(""))
        Assert.Equal(0, MelroroCommon.toSQLint(DBNull.Value))
        ' The space and the " kr" suffix go, and the decimal comma becomes a point, so "-1 234,50
        ' kr" gives the SQL text "-1234.50".
        Assert.Equal("-1234.50", MelroroCommon.toSQLdec("-1 234,50 kr"))
        Assert.Equal(0, MelroroCommon.toSQLdec("."))
    End Sub

    <Fact>
    Public Sub MoneyTakesTheLastShortGroupAsTheFraction()
        ' The groups are 1, 234 and 50; the last group has two digits, so it is taken as the
        ' fraction: 1234.5.
        Assert.Equal(1234.5D, MelroroCommon.moneyToDecimal("1 234,50"))
        Assert.Equal(1234D, MelroroCommon.moneyToDecimal("1 234"))
        Assert.Equal(-12.5D, MelroroCommon.moneyToDecimal("-12.50"))
        ' Every group after a point has three digits, so here the points only group digits:
        ' 1234567.
        Assert.Equal(1234567D, MelroroCommon.moneyToDecimal("1.234.567"))
        Assert.Equal(0D, MelroroCommon.moneyToDecimal("12 kr"))
    End Sub

    <Fact>
    Public Sub NodeContentFollowsThePathAndIndex()
        Dim xml = "<order><row><no>1</no></row><row><no>2</no><text>A &amp; B</text></row></order>"
        ' The bracketed index counts from zero, so row[1] is the second row, whose no is 2.
        Assert.Equal("2", MelroroCommon.nodeContent(xml, "order/row[1]/no"))
        Assert.Equal("A & B", MelroroCommon.nodeContent(xml, "order/row[1]/text"))
        ' The first row has no text element and this path carries no index; the expected result is
        ' Chr(0), not an empty string.
        Assert.Equal(Chr(0), MelroroCommon.nodeContent(xml, "order/row/text"))
        Assert.Equal("", MelroroCommon.nodeContent(xml, "order/price", ""))
    End Sub

    Friend Shared Sub SetProjectFormat(withoutDash As Integer, length0 As Integer, length1 As Integer)
        MelroroCommon.project_format_without_dash = withoutDash
        MelroroCommon.project_format_0_length = length0
        MelroroCommon.project_format_1_length = length1
    End Sub

    <Fact>
    Public Sub ProjectStringFollowsTheConfiguredFormat()
        ' The Finally sets the three globals back to zero even when an assertion fails, so later
        ' tests do not inherit this format.
        Try
            MelroroCommon.project_format_without_dash = 0
            Assert.Equal("12-3-45", MelroroCommon.getProjectString(12, 3, 45))
            Assert.Equal("12-3-", MelroroCommon.getProjectString(12, 3, 0))
            Assert.Equal("", MelroroCommon.getProjectString(0, 3, 45))
            ' In the dashless format the first part is padded to four digits, the second to two
            ' and the third left as it is: 1234, 5 and 678 give "1234" & "05" & "678".
            SetProjectFormat(1, 4, 2)
            Assert.Equal("123405678", MelroroCommon.getProjectString(1234, 5, 678))
        Finally
            CommonTests.SetProjectFormat(0, 0, 0)
        End Try
    End Sub

    <Fact>
    Public Sub Luhn10ChecksTheControlDigit()
        ' Doubling every second digit from the right and adding the digits of each product gives
        ' 70 here, a multiple of 10; with a last digit of 0 the sum is 67, so the next case fails.
        Assert.True(MelroroCommon.luhn10("79927398713"))
        Assert.False(MelroroCommon.luhn10("79927398710"))
    End Sub

    <Fact>
    Public Sub ValidDateAcceptsThisAndLastYearInEitherOrder()
        Dim y = Now.Year
        Dim output As String = ""
        Assert.True(MelroroCommon.validDate($"15.02.{y}", output))
        Assert.Equal($"{y}-02-15", output)
        ' The compact form is a two-digit year, then month and day: in 2025, "241231" becomes
        ' "2024-12-31".
        Assert.True(MelroroCommon.validDate($"{(y - 1) Mod 100:00}1231", output))
        Assert.Equal($"{y - 1}-12-31", output)
        Assert.False(MelroroCommon.validDate($"{y}-04-31"))
        ' A date two years back fails, because only this year and last year are accepted.
        Assert.False(MelroroCommon.validDate($"{y - 2}-01-10"))
    End Sub

    <Fact>
    Public Sub QuerystringValueTakesTheFirstMatchingKey()
        ' "&amp;" separates pairs as "&" does, and the first b wins, so the result is 2, not 3.
        Assert.Equal("2", MelroroCommon.querystringValue("a=1&amp;b=2&b=3", "b"))
        ' The value ends at a second "=", so "a=x=y" gives x.
        Assert.Equal("x", MelroroCommon.querystringValue("a=x=y", "a"))
        Assert.Equal("", MelroroCommon.querystringValue("a=1", "c"))
        Assert.Equal("", MelroroCommon.querystringValue(DBNull.Value, "a"))
    End Sub

    <Fact>
    Public Sub TransposeTurnsRowsIntoColumns()
        Dim data = "a" & vbTab & "b" & vbLf & "c" & vbTab & "d"
        ' Each column becomes a row, every cell is followed by a tab and every row by a line feed,
        ' and one more line feed ends the text.
        Assert.Equal("a" & vbTab & "c" & vbTab & vbLf & "b" & vbTab & "d" & vbTab & vbLf & vbLf, MelroroCommon.transpose(data))
    End Sub

    <Fact>
    Public Sub GetJustThePdfsDecodesTheFirstPdfAttachment()
        Dim pdf = System.Text.Encoding.ASCII.GetBytes("%PDF-1.4 invoice")
        Dim other = System.Text.Encoding.ASCII.GetBytes("%PDF-1.4 second")
        ' The first PDF's base64 is split over two lines, and the second PDF part has no
        ' transfer-encoding header.
        Dim mail = String.Join(vbCrLf, {
            "Content-Type: multipart/mixed; boundary=XX", "", "--XX",
            "Content-Type: text/plain; charset=utf-8", "", "Hej", "--XX",
            "Content-Type: application/pdf; name=invoice.pdf", "Content-Transfer-Encoding: base64", "",
            Convert.ToBase64String(pdf).Substring(0, 8), Convert.ToBase64String(pdf).Substring(8), "--XX",
            "Content-Type: application/pdf; name=second.pdf", "", Convert.ToBase64String(other), "--XX--"})
        Dim file = Path.GetTempFileName()
        Try
            IO.File.WriteAllText(file, mail)
            Dim result = MelroroCommon.getJustThePdfs(file)
            Assert.Equal({"invoice.pdf"}, result.Keys.ToArray())
            ' The two base64 lines are joined before decoding, so the bytes come back whole.
            Assert.Equal(pdf, result("invoice.pdf"))
        Finally
            IO.File.Delete(file)
        End Try
    End Sub

End Class
