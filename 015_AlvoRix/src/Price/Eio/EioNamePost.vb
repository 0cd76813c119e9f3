Namespace Price.Eio
''' <summary>
''' Splits one fixed-width line into three string fields at fixed offsets and marks the post as a
''' name post.
''' </summary>
Public Class EioNamePost
    Inherits EioPost
    Public Property ENumber As String
    Public Property Name As String
    Public Property PriceUpdated As String
    Public Sub New(s As String)
        Posttype = PostType.NamePost
        ' Index 1 is skipped. Lines shorter than 34 characters throw.
        ENumber = s.Substring(2, 7)
        Name = s.Substring(9, 25)
        ' Takes all characters from index 34 on, so a line of exactly 34 characters leaves this
        ' empty.
        PriceUpdated = s.Substring(34)
    End Sub
End Class
End Namespace
