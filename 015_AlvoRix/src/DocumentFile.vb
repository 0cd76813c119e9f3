Imports AlvoRix.DeDu
Imports System.Net.Http
Imports System.Net.Http.Formatting
Imports System.Data.Common


''' <summary>
''' Declares a public class with no members, so its instances carry no state or behaviour.
''' </summary>
Public Class DocumentFile

End Class
