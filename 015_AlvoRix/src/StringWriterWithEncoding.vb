Imports System.IO
Imports System.Text

''' <summary>
''' StringWriter implementation that correctly sets encoding.
'''  </summary>
Public Class StringWriterWithEncoding
    Inherits StringWriter

#Region "Style Code "

    ''' <summary>
    ''' StringWriter that allows you to set the encoding used
    ''' for the string written.
    '''
    ''' Otherwise the StringWriter's default encoding is used.
    ''' Uses UTF-16 (normal .NET default) when not specified.
    ''' </summary>
    ''' <param name="sb">
    ''' The StringBuilder instance to write to.
    ''' </param>
    Sub New(ByVal sb As StringBuilder)
        ' With no encoding given, output is reported as UTF-16.
        MyClass.New(sb, Encoding.Unicode)
    End Sub

    ''' <summary>
    ''' StringWriter creates its own StringBuilder here; only the reported encoding is chosen.
    ''' </summary>
    Sub New(ByVal encoding As Encoding)
        m_Encoding = encoding
    End Sub

    ''' <summary>
    ''' Creates a new text writer using the specified string builder and encoding.
    ''' Encoding is set by default to Unicode.
    ''' </summary>
    ''' <param name="sb">
    ''' Writer's string builder
    ''' </param>
    Sub New(ByVal sb As StringBuilder, ByVal encoding As Encoding)
        MyBase.New(sb)
        m_Encoding = encoding
    End Sub

    ''' <summary>
    ''' Gets the encoding to stamp output text with.
    ''' </summary>
    Public Overrides ReadOnly Property Encoding As Encoding
        Get
            ' Only the reported value changes, since text stays a .NET string; an XmlWriter over
            ' this writer puts this name in its XML declaration.
            Return m_Encoding
        End Get
    End Property

    Private m_Encoding As Encoding

#End Region

End Class
