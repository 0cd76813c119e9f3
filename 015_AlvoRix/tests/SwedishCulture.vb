Imports System.Globalization
Imports System.Threading

''' <summary>
''' The service runs with the sv-SE culture (comma decimals); tests that parse numbers run under it.
''' </summary>
Public MustInherit Class SwedishCulture
    Implements IDisposable

    Private ReadOnly _previous As CultureInfo = Thread.CurrentThread.CurrentCulture

    Protected Sub New()
        Thread.CurrentThread.CurrentCulture = New CultureInfo("sv-SE")
    End Sub

    Protected Shared Function DataFile(name As String) As String
        Return IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data", name)
    End Function

    Protected Shared Function DataLines(name As String) As String()
        Return IO.File.ReadAllLines(DataFile(name))
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Thread.CurrentThread.CurrentCulture = _previous
    End Sub
End Class
