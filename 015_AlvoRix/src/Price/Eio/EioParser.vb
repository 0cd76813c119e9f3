' Reads an EIO price file into typed posts and regroups them into articles. Parse turns every line
' into a post through GetEioPostFromRow. GetArticleItterator parses the whole file again and keeps
' only name and price posts. It starts a new Article at each name post and collects the following
' price posts whose vendor code matches.
Namespace Price.Eio
Public Class EioParser

    Private Property PathToFile As String

    Public Sub New(pathToFile As String)
        Me.PathToFile = pathToFile
    End Sub

    Public Function Parse() As List(Of EioPost)
        ' The whole file is decoded with Encoding.Default, so the result depends on the platform's
        ' default encoding.
        Dim lines = System.IO.File.ReadAllLines(Me.PathToFile, Text.Encoding.Default)
        Dim posts As List(Of EioPost) = New List(Of EioPost)
        For Each line In lines
            Dim post As EioPost = GetEioPostFromRow(line)
            posts.Add(post)
        Next
        Return posts
    End Function

    Public Shared Function IsEioFile(filePath As String) As Boolean
        ' Only the first line is checked for the marker, and an empty file makes First throw.
        Return (System.IO.File.ReadLines(filePath).First().Contains("EIOpriser"))

    End Function

    Private Function GetEioPostFromRow(s As String) As EioPost
        ' An empty line makes s(0) throw. The codes are those of PostType: "ST", "30", "SL", and
        ' "6" followed by the two-digit vendor code; any other row is a post of type None.
        Dim post As EioPost = New EioPost With {.Posttype = PostType.None}
        Select Case s(0) & Mid(s, 2, 1)
            Case "ST"
                post = New EioStartPost(s)
            Case "30"
                post = New EioNamePost(s)
            Case "SL"
                post = New EioEndPost(s)
            Case Else
                If s(0) = "6" Then post = New EioPricePost(s)
        End Select
        Return post
    End Function

    Public Iterator Function GetArticleItterator(vendorCode As VendorCode) As IEnumerable(Of Article)
        Dim currentArticle As Article
        For Each post In Me.Parse().Where(Function(p) p.Posttype = PostType.NamePost Or p.Posttype = PostType.PricePost).ToList()
            If post.Posttype = PostType.NamePost Then
                ' An article is yielded only when the next name post arrives and it holds at least
                ' one matching price. Name posts with no price for this vendor are therefore
                ' dropped.
                If Not IsNothing(currentArticle) AndAlso currentArticle.PriceList.Count > 0 Then
                    Yield currentArticle
                End If
                currentArticle = New Article()
                currentArticle.PriceList = New List(Of EioPricePost)
                currentArticle.Name = post
            ElseIf post.Posttype = PostType.PricePost Then
                If CType(post, EioPricePost).VendorCode = vendorCode Then
                    currentArticle.PriceList.Add(post)
                End If
            End If
        Next
        ' The last article has no following name post, so it is flushed here under the same
        ' non-empty rule.
        If Not IsNothing(currentArticle) AndAlso currentArticle.PriceList.Count > 0 Then
            Yield currentArticle
        End If
    End Function
End Class
End Namespace
