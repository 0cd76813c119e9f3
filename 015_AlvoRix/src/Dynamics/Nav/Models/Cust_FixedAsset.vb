' Plain property bag with a number, name, VAT number, blocked flag and ETag, usable only inside
' its own assembly.
Namespace Dynamics.Nav.Models
    Friend Class Cust_FixedAsset
        Public Property No As String
        Public Property Name As String
        Public Property VAT_Registration_No As String
        Public Property Blocked As Boolean
        Public Property ETag As String
    End Class
End Namespace
