' Reads one fixed-width base-price line into an IBasePrice record, adding the article group and a
' one-digit net-price code.
Imports AlvoRix.Infrastructure.Price
Namespace Price.Carpings

    Public Class CarpingsBasePrice
        Implements IBasePrice

#Region "Properties"

        'IBasePrice

        Public Property ArticleNumber As String Implements IBasePrice.ArticleNumber
        Public Property ArticleName As String Implements IBasePrice.ArticleName
        Public Property Unit As String Implements IBasePrice.Unit
        Public Property Price As Integer Implements IBasePrice.Price

        Public Property ArticleGroup As String
        Public Property NetPriceCode As Integer

#End Region

        Public Sub New()

        End Sub

        ''' <summary>
        ''' Columns are 1-based: article 1–10, name 11–40, unit 41–43, price 45–52, group 54–58,
        ''' code 60. Unlike the discount parser, a blank price or code is not mapped to Nothing, so
        ''' it fails conversion and surfaces as the wrapped exception.
        ''' </summary>
        Public Sub New(line As String)
            Try
                ArticleNumber = Trim(Mid(line, 1, 10))
                ArticleName = Trim(Mid(line, 11, 30))
                Unit = Trim(Mid(line, 41, 3))
                Me.Price = Trim(Mid(line, 45, 8))
                ArticleGroup = Trim(Mid(line, 54, 5))
                NetPriceCode = Trim(Mid(line, 60, 1))

            Catch ex As Exception
                Throw New Exception("Error parsing price line to CapingsBasePrice", ex)
            End Try

        End Sub

    End Class
End Namespace
