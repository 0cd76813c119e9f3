Namespace Price.Eio
''' <summary>
''' EIO Post type
''' </summary>
Public Enum PostType

    ''' <summary>
    ''' Post start
    ''' </summary>
    ''' <remarks>
    ''' "ST"
    ''' </remarks>
    StartPost

    ''' <summary>
    ''' Product information
    ''' </summary>
    ''' <remarks>
    ''' "30"
    ''' </remarks>
    NamePost

    ''' <summary>
    ''' Product price information
    ''' </summary>
    ''' <remarks>
    ''' "60"
    ''' </remarks>
    PricePost

    ''' <summary>
    ''' Post end
    ''' </summary>
    ''' <remarks>
    ''' "SL"
    ''' </remarks>
    EndPost

    ''' <summary>
    ''' A row that is none of the above
    ''' </summary>
    None = -1
End Enum
End Namespace
