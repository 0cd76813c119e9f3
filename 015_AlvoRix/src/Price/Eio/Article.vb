' Groups one article's name post with the price posts that EioParser collected for it.
Namespace Price.Eio
Public Class Article
    Public Property Name As EioNamePost
    Public Property PriceList As List(Of EioPricePost)
End Class
End Namespace
