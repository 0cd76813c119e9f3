Namespace Price.Eio
''' <summary>
''' Each value is the character code of the letter in its summary, so casting the value to Char
''' gives the file code.
''' </summary>
Public Enum ResponsibillityCode

    ''' <summary>
    ''' "J"
    ''' </summary>
    IncreacedResponcibillityApplyes = 74

    ''' <summary>
    ''' "N"
    ''' </summary>
    IncreacedResponcibillityNotApplyes = 78

    ''' <summary>
    ''' "A"
    ''' </summary>
    OtherDeal = 65
End Enum
End Namespace
