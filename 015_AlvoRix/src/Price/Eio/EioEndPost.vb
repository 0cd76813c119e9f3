' Represents the closing row of an EIO file and keeps its article count as raw text.
Namespace Price.Eio
Friend Class EioEndPost
    Inherits EioPost
    Public Property NumberOfArticles As String

    Public Sub New(s As String)
        Posttype = PostType.EndPost
        NumberOfArticles = s.Substring(1, 6)
    End Sub
End Class
End Namespace
