Namespace Ftp.Models
''' <summary>
''' Result of a configuration check: when Valid is False, Message says why.
''' </summary>
Public Class FtpConfigurationValidationResult
    Public Sub New()

    End Sub

    Public Property Message As String
    Public Property Valid As Boolean
End Class
Public Class BaseFtpConfiguration
    Public Sub New()

    End Sub

    Public Property Host As String
    Public Property Username As String
    Public Property Password As String

    ''' <summary>
    ''' Only the Host prefix is checked; Username and Password are not examined.
    ''' </summary>
    Public Function Validate() As FtpConfigurationValidationResult
        Dim result = New FtpConfigurationValidationResult With {.Message = "", .Valid = True}
        If Not Host.StartsWith("ftp://") Then
            result.Valid = False
            result.Message = "Host property must start with a protocol specification (ftp://, http://, ...)"
        End If
        Return result
    End Function


End Class

End Namespace
