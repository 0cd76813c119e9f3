' Provides string extension checks for letter case and an edge-trimming helper, each scanning
' characters with Char tests.
Imports System.Runtime.CompilerServices

Namespace SupplierInvoice.Lib
Public Module StringExtentions
    ''' <summary>
    ''' Passes any string with no lowercase letter or digit, so "" and "AB-" give True and "A1"
    ''' gives False; IsLower mirrors it for uppercase.
    ''' </summary>
    <Extension()>
    Public Function IsUpper(value As String) As Boolean
        For i As Integer = 0 To value.Length - 1
            If Char.IsLower(value(i)) OrElse Char.IsDigit(value(i)) Then
                Return False
            End If
        Next
        Return True
    End Function


    <Extension()>
    Public Function IsLower(value As String) As Boolean
        For i As Integer = 0 To value.Length - 1
            If Char.IsUpper(value(i)) OrElse Char.IsDigit(value(i)) Then
                Return False
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' Removes parentheses and colons only at the ends, so "(12):" becomes "12" and inner ones
    ''' stay.
    ''' </summary>
    <Extension()>
    Public Function Clean(value As String) As String
        Dim delimeters = New Char() {"("c, ")"c, ":"c}
        Return value.Trim(delimeters)
    End Function

    ''' <summary>
    ''' Needs a first character that is neither lowercase nor a digit, and no later uppercase letter
    ''' or digit: "Faktura" and "-ab" pass, "FAktura" fails.
    ''' </summary>
    <Extension()>
    Public Function IsCapitalized(value As String) As Boolean
        If value Is String.Empty Then
            Return False
        End If

        If Char.IsLower(value(0)) OrElse Char.IsDigit(value(0)) Then
            Return False
        End If

        For i As Integer = 1 To value.Length - 1
            If Char.IsUpper(value(i)) OrElse Char.IsDigit(value(i)) Then
                Return False
            End If
        Next

        Return True
    End Function
End Module
End Namespace
