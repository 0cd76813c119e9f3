' Base post that carries only its kind; unrecognised rows stay as this type with PostType.None.
Namespace Price.Eio
Public Class EioPost
    Public Property Posttype As PostType
End Class
End Namespace
