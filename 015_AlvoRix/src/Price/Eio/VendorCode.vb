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
    ''' <summary>
    ''' Elektroskandia's price posts; the code gives no code of its own for it, so it is EScandia's.
    ''' </summary>
    ElektroskandiaThreeSevenTwo = EScandia
End Enum
End Namespace
