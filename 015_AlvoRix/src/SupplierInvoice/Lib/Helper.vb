' Cleans raw OCR text, splits it into tokens and maps each token to a tag describing its shape. It
' then counts tokens and n-grams across a corpus in which each invoice is an array of tokens or
' tags. Each step's output fits the next step's input: cleaned text goes to the tokenizer, token
' or tag arrays go to the padded bigram and trigram builders, and their results go to the counters
' and next-item indexes. Every method is shared and keeps no state, building fresh collections on
' each call.
Imports System.Text.RegularExpressions

Namespace SupplierInvoice.Lib
Public Class Helper
    ''' <summary>
    ''' Runs three passes in order. First every double quote is doubled, as CSV escaping does. Then
    ''' a number glued to a sek or SEK suffix gets a space, so "-120,50SEK" becomes "-120,50 SEK",
    ''' while "Sek" stays joined. Last, any whitespace run, newlines included, becomes one space;
    ''' leading or trailing space is not trimmed.
    ''' </summary>
    Public Shared Function CleanOcr(ocr As String) As String
        Dim afterQuotes As String = ocr.Replace("""", """""")
        Dim commabetweendigitandsekrm As String = Regex.Replace(afterQuotes, "(-?\d+[\,\.]?\d*)(sek|SEK)", Function(match) $"{match.Groups(1).Value} {match.Groups(2).Value}")
        Dim afterNewline As String = Regex.Replace(commabetweendigitandsekrm, "[\t\s]+", " ")

        Return afterNewline
    End Function


    ''' <summary>
    ''' Splits on each single whitespace character, so adjacent spaces or a leading or trailing
    ''' space yield empty tokens, which TagTokens tags OTHER.
    ''' </summary>
    Public Shared Function Tokenize(ocr As String) As String()
        Return Regex.Split(ocr, "\s")
    End Function

    ''' <summary>
    ''' Tags according to rules specific to this application
    ''' </summary>
    Public Shared Function TagTokens(tokens As String()) As String()
        ' Gets one tag per token in input order, so the result lines up index by index with the
        ' tokens.
        Dim taggedTokens = New List(Of String)

        'regular expression
        Dim rxCAPITALIZED = "^[A-ZÅÄÖ][a-zåäö]+$"
        Dim rxCAMELCASE_CAPITALIZED = "^[A-ZÅÄÖ][a-zåäö]+[A-ZÅÄÖ][a-zåäö]+$"
        Dim rxUPPERCASE = "^[A-ZÅÄÖ]+$"
        Dim rxLOWERCASE = "^[a-zåäö]+$"
        Dim rxDECIMAL_NUMBER = "^-?\d+[\.\,]\d+$"
        Dim rxDATE = "^\d{4}-\d{2}-\d{2}$"
        Dim rxNUMBER = "^\d+$"
        Dim rxNUMBER_DASHED = "^\d+-\d+$"
        Dim rxWORD_DASHED = "^[a-zåäöA-ZÅÄÖ]+-[a-zåäöA-ZÅÄÖ]+$"
        Dim rxWORD_DOTTED = "^[a-zåäöA-ZÅÄÖ]+\.[a-zåäöA-ZÅÄÖ]+$"
        Dim rxOTHER_XDASHED = "^[a-zåäöA-ZÅÄÖ\d]+[xX][a-zåäöA-ZÅÄÖ\d]+$"
        Dim rxOTHER_DASHED = "^[a-zåäöA-ZÅÄÖ\d]+[-][a-zåäöA-ZÅÄÖ\d]+$"
        Dim rxOTHER_COMMADASHED = "^[a-zåäöA-ZÅÄÖ\d]+[,][a-zåäöA-ZÅÄÖ\d]+$"
        Dim rxOTHER_SLASHDASHED = "^[a-zåäöA-ZÅÄÖ\d]+[/][a-zåäöA-ZÅÄÖ\d]+$"
        Dim rxSE_NUMBER = "^SE\d+$"
        Dim rxNUMBER_CHAR = "^\d+[a-zåäöA-ZÅÄÖ]+$"
        Dim rxCHAR_NUMBER = "^[a-zåäöA-ZÅÄÖ]+\d+$"
        Dim rxSLASH = "^/$"
        Dim rxPERCENT = "^%$"
        Dim rxSTRING1 = "^[a-zåäöA-ZÅÄÖ]$"


        ' The checks run top to bottom and the first match wins, so reordering them changes tags.
        ' "12,50" fits both DECIMAL_NUMBER and OTHER_COMMADASHED but gets DECIMAL_NUMBER, and
        ' "SE556" gets SE_NUMBER before CHAR_NUMBER can claim it. Letter classes cover ASCII plus
        ' å, ä and ö only, so "Café" falls through to OTHER.
        For Each token As String In tokens
            If Regex.IsMatch(token, rxCAPITALIZED) Then
                taggedTokens.Add("CAPITALIZED")
            ElseIf Regex.IsMatch(token, rxCAMELCASE_CAPITALIZED) Then
                taggedTokens.Add("CAMELCASE_CAPITALIZED")
            ElseIf Regex.IsMatch(token, rxUPPERCASE) And token.Length > 1 Then
                taggedTokens.Add("UPPERCASE")
            ElseIf Regex.IsMatch(token, rxLOWERCASE) Then
                taggedTokens.Add("LOWERCASE")
            ElseIf Regex.IsMatch(token, rxDECIMAL_NUMBER) Then
                taggedTokens.Add("DECIMAL_NUMBER")
            ElseIf Regex.IsMatch(token, rxDATE) Then
                taggedTokens.Add("DATE")
            ElseIf Regex.IsMatch(token, rxNUMBER) Then
                taggedTokens.Add("NUMBER")
            ElseIf Regex.IsMatch(token, rxNUMBER_DASHED) Then
                taggedTokens.Add("NUMBER_DASHED")
            ElseIf Regex.IsMatch(token, rxWORD_DASHED) Then
                taggedTokens.Add("WORD_DASHED")
            ElseIf Regex.IsMatch(token, rxWORD_DOTTED) Then
                taggedTokens.Add("WORD_DOTTED")
            ElseIf Regex.IsMatch(token, rxOTHER_XDASHED) Then
                taggedTokens.Add("OTHER_XDASHED")
            ElseIf Regex.IsMatch(token, rxOTHER_DASHED) Then
                taggedTokens.Add("OTHER_DASHED")
            ElseIf Regex.IsMatch(token, rxOTHER_COMMADASHED) Then
                taggedTokens.Add("OTHER_COMMADASHED")
            ElseIf Regex.IsMatch(token, rxOTHER_SLASHDASHED) Then
                taggedTokens.Add("OTHER_SLASHDASHED")
            ElseIf Regex.IsMatch(token, rxSE_NUMBER) Then
                taggedTokens.Add("SE_NUMBER")
            ElseIf Regex.IsMatch(token, rxNUMBER_CHAR) Then
                taggedTokens.Add("NUMBER_CHAR")
            ElseIf Regex.IsMatch(token, rxCHAR_NUMBER) Then
                taggedTokens.Add("CHAR_NUMBER")
            ElseIf Regex.IsMatch(token, rxSLASH) Then
                taggedTokens.Add("SLASH")
            ElseIf Regex.IsMatch(token, rxPERCENT) Then
                taggedTokens.Add("PERCENT")
            ElseIf Regex.IsMatch(token, rxSTRING1) Then
                taggedTokens.Add("STRING1")
            Else
                taggedTokens.Add("OTHER")
            End If

        Next

        Return taggedTokens.ToArray()
    End Function

    Public Shared Function CountTags(ByRef corpus As String()) As Dictionary(Of String, Integer)
        Return Nothing
    End Function


    ''' <summary>
    ''' Creates an index from a corpus of tagged or untagged tokens.
    ''' Each element in the index represents one token, and how many times it has occured
    ''' in all the invoices in the corpus.
    ''' </summary>
    Public Shared Function Index(tokenList As List(Of String())) As Dictionary(Of String, Integer)
        Dim tokenIndex = New Dictionary(Of String, Integer)
        'loop through all invoice token lists
        For Each tokens In tokenList
            For Each token In tokens
                ' Keys use case-sensitive string equality, so {"A","B"} and {"a","A"} give A=2,
                ' B=1, a=1; an empty list gives an empty dictionary.
                If tokenIndex.Keys.Contains(token) Then
                    tokenIndex(token) += 1
                Else
                    tokenIndex.Add(token, 1)
                End If
            Next
        Next
        Return tokenIndex
    End Function

    ''' <summary>
    ''' Counts tokens over all invoices without adding padding markers, unlike the n-gram counters:
    ''' {{"A","B"},{"A"}} gives A=2, B=1.
    ''' </summary>
    Public Shared Function UnigramCount(corpus As String()()) As Dictionary(Of String, Integer)
        Dim counts = New Dictionary(Of String, Integer)
        'Loop through all invoices in the corpus
        For Each invoice In corpus
            For Each token In invoice
                If Not counts.ContainsKey(token) Then
                    counts.Add(token, 1)
                Else
                    counts(token) += 1
                End If
            Next
        Next
        Return counts
    End Function

    ''' <summary>
    ''' Counts include the boundary pairs that Bigrams adds, so tags {"A","B"} contribute (*,A),
    ''' (A,B) and (B,STOP).
    ''' </summary>
    Public Shared Function BigramCount(corpus As String()()) As Dictionary(Of String(), Integer)
        ' Arrays compare by reference by default, so without this comparer each new pair would be
        ' its own key stuck at count 1.
        Dim counts = New Dictionary(Of String(), Integer)(New StringArrayComparer())
        'Loop through all invoices in the corpus
        For Each invoice In corpus
            For Each trigram In Bigrams(invoice)
                If Not counts.ContainsKey(trigram) Then
                    counts.Add(trigram, 1)
                Else
                    counts(trigram) += 1
                End If
            Next
        Next
        Return counts
    End Function

    Public Shared Function TrigramCount(corpus As String()()) As Dictionary(Of String(), Integer)
        Dim counts = New Dictionary(Of String(), Integer)(New StringArrayComparer())
        'Loop through all invoices in the corpus
        For Each invoice In corpus
            ' Tags {"A","B"} contribute (*,*,A), (*,A,B) and (A,B,STOP), and the two start markers
            ' give the first tag a two-item history.
            For Each trigram In Trigrams(invoice)
                If Not counts.ContainsKey(trigram) Then
                    counts.Add(trigram, 1)
                Else
                    counts(trigram) += 1
                End If
            Next
        Next
        Return counts
    End Function

    ''' <summary>
    ''' Builds a two dimensional dictionary containing trigram frequencies
    ''' </summary>
    Public Shared Function WordBigramIndex(trigrams As String()()) As Dictionary(Of String(), Dictionary(Of String, Integer))
        ' Maps each two-item history to counts of the item that follows it. Given rows (*,*,A),
        ' (*,*,B), (*,*,A), it yields {*,*} -> {A:2, B:1}. Rows need at least three items or
        ' indexing throws.
        Dim index = New Dictionary(Of String(), Dictionary(Of String, Integer))(New StringArrayComparer())
        For Each trigram In trigrams
            ' A new array is built for each row, so finding the existing entry relies on the
            ' content comparer.
            Dim bigram = {trigram(0), trigram(1)}
            If Not index.ContainsKey(bigram) Then
                index.Add(bigram, New Dictionary(Of String, Integer) From {{trigram(2), 1}})
            Else
                If Not index(bigram).ContainsKey(trigram(2)) Then
                    index(bigram).Add(trigram(2), 1)
                Else
                    index(bigram)(trigram(2)) += 1
                End If
            End If
        Next
        Return index
    End Function


    ''' <summary>
    ''' Works like WordBigramIndex with a one-item history: pairs (A,B), (A,C), (A,B) give A -&gt;
    ''' {B:2, C:1}; plain string keys need no custom comparer.
    ''' </summary>
    Public Shared Function WordUnigramIndex(bigrams As String()()) As Dictionary(Of String, Dictionary(Of String, Integer))
        Dim index = New Dictionary(Of String, Dictionary(Of String, Integer))
        For Each bigram In bigrams
            Dim firstword = bigram(0)

            If Not index.ContainsKey(firstword) Then
                index.Add(firstword, New Dictionary(Of String, Integer) From {{bigram(1), 1}})
            Else
                If Not index(firstword).ContainsKey(bigram(1)) Then
                    index(firstword).Add(bigram(1), 1)
                Else
                    index(firstword)(bigram(1)) += 1
                End If
            End If
        Next
        Return index
    End Function


    Public Shared Function Bigrams(ocrTags As String()) As String()()
        Dim bigram = New List(Of String())
        ' One "*" before and "STOP" after give n+1 pairs for n tags, so an empty input still
        ' yields (*,STOP).
        Dim enclosed = New List(Of String) From {"*"}
        enclosed.AddRange(ocrTags)
        enclosed.Add("STOP")

        For i As Integer = 0 To enclosed.ToArray.Length - 2
            bigram.Add({enclosed(i), enclosed(i + 1)})
        Next

        Return bigram.ToArray()
    End Function

    Public Shared Function Trigrams(ocrTags As String()) As String()()
        Dim trigramList = New List(Of String())
        ' Two "*" markers and one "STOP" give n+1 triples for n tags, so an empty input yields
        ' (*,*,STOP).
        Dim enclosed = New List(Of String) From {"*", "*"}
        enclosed.AddRange(ocrTags)
        enclosed.Add("STOP")

        For i = 0 To enclosed.ToArray.Length - 3
            trigramList.Add({enclosed(i), enclosed(i + 1), enclosed(i + 2)})
        Next

        Return trigramList.ToArray()
    End Function

    Private Class StringArrayComparer
        Implements IEqualityComparer(Of String())

        Public Overloads Function Equals(x As String(), y As String()) As Boolean Implements IEqualityComparer(Of String()).Equals
            ' Two Nothing arrays are equal, while one Nothing never equals an array; otherwise
            ' items are compared in order, so {"a","b"} differs from {"b","a"}.
            If x Is Nothing OrElse y Is Nothing Then
                Return x Is y
            End If
            Return x.SequenceEqual(y)
        End Function

        Public Overloads Function GetHashCode(obj As String()) As Integer Implements IEqualityComparer(Of String()).GetHashCode
            If obj Is Nothing Then
                Return 0
            End If
            ' Starting from 17, each item's hash is folded in after shifting the running value, so
            ' order matters and arrays equal under Equals hash alike; a Nothing item adds 0.
            Dim hash As Integer = 17
            For Each item In obj
                hash = (hash << 5) Xor (hash >> 27) Xor If(item Is Nothing, 0, item.GetHashCode())
            Next
            Return hash
        End Function
    End Class
End Class
End Namespace
