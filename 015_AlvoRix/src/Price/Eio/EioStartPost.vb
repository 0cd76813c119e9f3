' Holds the opening ST header row as raw text: an 8-character update stamp from index 1, a
' 10-character data-set name, then free text.
Namespace Price.Eio
Friend Class EioStartPost
    Inherits EioPost
    Public Property PriceUpdated As String
    Public Property DataSetName As String
    Public Property TextInformation As String

    Public Sub New(s As String)
        Posttype = PostType.StartPost
        PriceUpdated = s.Substring(1, 8)
        DataSetName = s.Substring(9, 10)
        TextInformation = s.Substring(19)
    End Sub
End Class
End Namespace
