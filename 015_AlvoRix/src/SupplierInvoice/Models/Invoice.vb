' Turns the OCR text of an invoice into tagged words. GetLines normalises the text into lines that
' carry content, and Tag gives each word a shape label such as DIDGITS or DOUBLE. MarkTokens then
' writes every word as <TAG|word>, one output string per line. The parameterless Tokenize stores
' that result in MarkedOcr, while GetTokens returns the same markers as a flat sequence. Both read
' Ocr, so it must be set first, normally through the string constructor.
Imports System.Text.RegularExpressions
Imports AlvoRix.SupplierInvoice.Lib

Namespace SupplierInvoice.Models
    Public Class Invoice
        Public Property Ocr As String
        Public Property MarkedOcr As String
        Public Property Tokens As List(Of Tuple(Of String, String))

        Sub New()

        End Sub

        Sub New(ocrString As String)
            Me.Ocr = ocrString
        End Sub
        ''' <summary>
        ''' Tabs become spaces, runs of spaces collapse to one, CR is dropped and the text is split
        ''' on LF. Lines shorter than two characters, or made only of non-word characters, are
        ''' discarded; for example "Total\t\t 100\r\n-\r\n" yields just "Total 100".
        ''' </summary>
        Public Function GetLines(s As String, Optional removeEmpty As Boolean = True) As String()
            Dim r1 = New Regex("\\r\\n")
            Dim removeWhiteSpaceExceptNewLine = New Regex("^\W+$")
            Dim whitespace = New Regex(" +")

            Dim [short] = r1.Split(s)
            Dim content = Replace(s, Chr(9), " ")
            content = whitespace.Replace(content, " ")

            Return Replace(content, vbCr, "").Split(vbLf) _
                    .Where(Function(x As String) Not removeEmpty OrElse Not String.IsNullOrEmpty(x)) _
                    .Where(Function(x As String) x.Length > 1) _
                    .Where(Function(x As String) Not removeWhiteSpaceExceptNewLine.IsMatch(x)) _
                    .ToArray()
        End Function

        Private Function Tokenize(text As String) As List(Of String)
            Dim patterns = "\d{1,3}([,\. ]?\d{3})* 00(?:\s)|[0-9Il]{1,3}([,\. ]?[0-9Il]{3})*([,\.])\d{2}(?:\s)|[A-Öa-ö0-9_\-\?\(\)\&%\+\.\#:"",;\*']+"
            Dim matches = Regex.Matches(text, patterns).Cast(Of Match).Select(Function(item) item.ToString.Trim)
            Return matches.ToList
        End Function

        Private Function Tag(word As String) As String
            Dim wordPattern = New Regex("^\w+$")
            Dim didgitsPattern = New Regex("^\d+$")
            Dim dashedDidgitsPattern = New Regex("^\d+(-\d+)+$")

            ' Leading brackets and trailing punctuation are stripped before testing, so "12-34,"
            ' is judged as "12-34".
            word = word.Trim.TrimEnd(":", ")", ".", ",").TrimStart("(")

            ' The function name acts as its result variable, so a word matching no test stays
            ' OTHER.
            tag = "OTHER"
            Dim doubleValue As Double = 0
            Dim tagList As List(Of String) = New List(Of String)

            If word.Length > 1 And wordPattern.IsMatch(word) And word.IsUpper() Then
                tagList.Add("UPPER_CASE")
            End If
            If word.Length > 1 And wordPattern.IsMatch(word) And word.IsLower() Then
                tagList.Add("LOWER_CASE")
            End If
            If word.Length > 1 And wordPattern.IsMatch(word) And word.IsCapitalized() Then
                tagList.Add("CAPITALIZED")
            End If
            If didgitsPattern.IsMatch(word) Then
                tagList.Add("DIDGITS")
            End If

            If word.Contains(",") Or word.Contains(".") Then
                If Double.TryParse(word, doubleValue) Then
                    tagList.Add("DOUBLE")
                End If
            End If

            If word.Length > 1 AndAlso word(word.Length - 1) = "%"c Then
                If Double.TryParse(word.Substring(0, word.Length - 1), doubleValue) Then
                    tagList.Add("DOUBLE_PERCENT")
                End If
            End If
            If dashedDidgitsPattern.IsMatch(word) Then
                tagList.Add("DASHED_DIDGITS")
            End If

            ' Every matching label is kept and the labels are joined by dashes; "12-34" matches
            ' only the dashed-digits pattern and gets DASHED_DIDGITS.
            If tagList.Count > 0 Then
                tag = String.Join("-", tagList.ToArray())
            End If
            Return tag
        End Function

        ''' <summary>
        ''' Each line is split on single spaces, which relies on GetLines having already collapsed
        ''' whitespace. The output has one string per line, with each word shown as
        ''' &lt;TAG|word&gt;. The tag comes from the trimmed word, but the shown word keeps its
        ''' punctuation.
        ''' </summary>
        Public Function MarkTokens(sArray() As String) As List(Of String)
            Dim whiteSpacePattern = New Regex(" ")
            Dim tokens As List(Of Tuple(Of String, String)) = New List(Of Tuple(Of String, String))
            Dim combinationList = New List(Of String)
            For Each item In sArray
                Dim line = item.Trim
                Dim wordList = whiteSpacePattern.Split(line) _
                                    .Select(Function(word) New Tuple(Of String, String)(Tag(word), word)) _
                                    .Select(Function(pair) String.Format("<{0}|{1}>", pair.Item1, pair.Item2))
                combinationList.Add(String.Join(" ", wordList.ToArray))

            Next
            Return combinationList
        End Function

        Public Function Diversify() As String
            Return ""
        End Function

        Public Sub Tokenize()
            Dim lines As String() = GetLines(Me.Ocr, True)
            Dim diversifiedOcr As String = Diversify()

            Dim allwords = Tokenize(Me.Ocr)
            Dim globalList = allwords _
                                       .Where(Function(word) word.Length > 0) _
                                       .Select(Function(word) New Tuple(Of String, String)(Tag(word.Clean()), word.Clean())) _
                                       .Select(Function(pair) String.Format("<{0}|{1}>", pair.Item1, pair.Item2)).ToList()

            Dim combinationList = MarkTokens(lines)

            ' Lines are rejoined with the platform newline, so MarkedOcr keeps the line structure
            ' that GetLines produced.
            Me.MarkedOcr = String.Join(vbNewLine, combinationList.ToArray)

        End Sub

        Public Function GetTokens() As IEnumerable(Of String)
            Dim lines As String() = GetLines(Me.Ocr, True)

            Dim combinationList = MarkTokens(lines)

            ' Splitting the marked lines on spaces returns one <TAG|word> marker per element,
            ' since words contain no spaces after MarkTokens split them.
            Return combinationList.SelectMany(Function(s) s.Split(New Char() {" "}))
        End Function
    End Class

End Namespace
