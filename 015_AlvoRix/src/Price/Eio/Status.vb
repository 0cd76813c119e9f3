Namespace Price.Eio
''' <summary>
''' Each value is the character code of the character in its summary, e.g. 32 is a space.
''' </summary>
Public Enum Status

    ''' <summary>
    ''' "+"
    ''' </summary>
    NewProduct = 43

    ''' <summary>
    ''' "-"
    ''' </summary>
    PriceNotUpdated = 45

    ''' <summary>
    ''' " "
    ''' </summary>
    PriceUpdated = 32

    ''' <summary>
    ''' "?"
    ''' </summary>
    PriceOnRequest = 63
End Enum
End Namespace
