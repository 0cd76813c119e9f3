Imports System.ServiceModel

''' <summary>
''' Declares no members, so instances hold no state.
''' </summary>
Public Class ArticleGroupDiscount

End Class

''' <summary>
''' Also memberless and independent of the class above.
''' </summary>
Public Class OnninenArticleNetPrice
End Class
