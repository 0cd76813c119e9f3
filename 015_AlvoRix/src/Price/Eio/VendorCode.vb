Namespace Price.Eio
''' <summary>
''' Members without a value take the previous one plus one, so Ahlsell is 2, Selga 3 and Solar 7.
''' </summary>
Public Enum VendorCode
    EScandia = 1
    Ahlsell
    Selga
    Moel = 6
    Solar
    Elkedjan = 10
    Storel = 11
    EelTeknik = 13
End Enum
End Namespace
