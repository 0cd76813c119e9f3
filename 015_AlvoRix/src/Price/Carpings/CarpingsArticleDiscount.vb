' Turns one fixed-width discount line into a record for an article group, tied to a customer and
' optionally to one article. The parameterless constructor leaves every field at its default.
Namespace Price.Carpings
Public Class CarpingsArticleDiscount

    'Rabatter för Varugrupp och pristyp

#Region "Properties"

    Public Property ArticleGroup As String
    Public Property Name As String
    Public Property Discount As Integer
    Public Property CustomerNumber As String
    Public Property ArticleNumber As String
    Public Property NetPrice As Integer

#End Region

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Fields are read by 1-based column: group 1–5, name 6–31, discount 32–35, customer 36–45,
    ''' article 46–60, net price 61–68. Mid past the end of a short line returns an empty field.
    ''' </summary>
    Public Sub New(line As String)
        Try
            ArticleGroup = Trim(Mid(line, 1, 5))
            Name = Trim(Mid(line, 6, 26))
            Dim tmpDiscount As String = Trim(Mid(line, 32, 4))
            If (tmpDiscount = "") Then
                ' A blank field becomes Nothing, which converts to 0 rather than failing the
                ' Integer conversion.
                tmpDiscount = Nothing
            End If
            Discount = tmpDiscount
            CustomerNumber = Trim(Mid(line, 36, 10))
            Dim tmpArticleNumber As String = Trim(Mid(line, 46, 15))
            If tmpArticleNumber = "" Then
                tmpArticleNumber = Nothing
            End If
            ArticleNumber = tmpArticleNumber
            Dim tmpNetPrice As String = Trim(Mid(line, 61, 8))
            If (tmpNetPrice = "") Then
                tmpNetPrice = Nothing
            End If
            NetPrice = tmpNetPrice
        Catch ex As Exception
            Throw New Exception("Error parsing price line to CarpingArticleDiscount object", ex)
        End Try
    End Sub

End Class
End Namespace
