' Declares an Export class in Symbrio.Actions that holds no members.
Namespace Symbrio.Actions
Public Class Export

End Class
End Namespace
