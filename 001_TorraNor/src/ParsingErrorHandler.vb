' Handles parse errors by writing each error's description to the static Serilog logger at
' Information level.
Imports Quarivex.Extensions.OpenPop
Imports Serilog

Class ParsingErrorHandler
    Implements IParsingErrorHandler

    Public Sub HandleParseError(ByVal [error] As ParseError) Implements IParsingErrorHandler.HandleParseError
        Log.Information([error].Description)
    End Sub
End Class
