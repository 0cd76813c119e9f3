' Holds one vendor's price row for the preceding article, with every field kept as raw text.
Namespace Price.Eio
Public Class EioPricePost
    Inherits EioPost
    Public Property VendorCode As String
    Public Property VendorPrice As String
    Public Property Status As String
    Public Property DiscountCode As String
    Public Property ResponsibillityCode As String

    ''' <summary>
    ''' Index 0 is the leading 6. The vendor code is 1–2, price 3–10, status 11, discount code
    ''' 12–17, and the responsibility code is the rest. A row shorter than 18 characters throws.
    ''' </summary>
    Public Sub New(s As String)
        Posttype = PostType.PricePost
        VendorCode = s.Substring(1, 2)
        VendorPrice = s.Substring(3, 8)
        Status = s.Substring(11, 1)
        DiscountCode = s.Substring(12, 6)
        ResponsibillityCode = s.Substring(18)
    End Sub

End Class
End Namespace
