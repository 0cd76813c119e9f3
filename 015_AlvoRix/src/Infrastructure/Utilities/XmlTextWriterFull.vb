Imports System.Xml
Imports System.IO

Namespace Infrastructure.Utilities
    Public Class XmlTextWriterFull
        Inherits XmlTextWriter

        ' Create an instance of this class, and use the normal
        ' XmlTextWriter methods
        Public Sub New(ByVal sink As TextWriter)
            MyBase.New(sink)
        End Sub

        ' Override the WriteEndElement function with a call to the
        '  version which writes end elements fully
        Public Overrides Sub WriteEndElement()
            ' Empty elements come out as <a></a> instead of the self-closing <a/>.
            WriteFullEndElement()
        End Sub

    End Class
End Namespace
