Namespace Infrastructure

    ''' <summary>
    ''' Marks an importer of this library.
    ''' </summary>
    Public Interface IAlvoRix
    End Interface

    ''' <summary>
    ''' Marks an importer of articles.
    ''' </summary>
    Public Interface IArticleImporter
    End Interface

End Namespace

Namespace Infrastructure.Price

    ''' <summary>
    ''' The fields every supplier's base price row has.
    ''' </summary>
    Public Interface IBasePrice
        Property ArticleNumber As String
        Property ArticleName As String
        Property Unit As String
        Property Price As Integer
    End Interface

End Namespace
