Imports Newtonsoft.Json
''' <summary>
''' Turns lists, dictionaries, exceptions and arbitrary objects into single strings for logging.
''' Collections are flattened into one line, an exception into its message, first inner message and
''' stack trace, and any other value into indented JSON.
''' </summary>
Module Extensions

    <System.Runtime.CompilerServices.Extension()> _
    Function ToLogString(Of T)(ByVal source As List(Of T)) As String
        Dim builder As New System.Text.StringBuilder
        For Each value As T In source
            ' Each item is followed by ", ", so a list of 1 and 2 gives "1, 2, " with a trailing
            ' separator, and an empty list gives an empty string.
            builder.Append(value.ToString() & ", ")
        Next
        Return builder.ToString()
    End Function

    <System.Runtime.CompilerServices.Extension()> _
    Function ToLogString(Of T, S)(ByVal source As Dictionary(Of T, S)) As String
        Dim builder As New System.Text.StringBuilder
        For Each kvp As KeyValuePair(Of T, S) In source
            ' String.Format writes a Nothing value as empty text, so key "a" with value Nothing
            ' gives "a: , ".
            builder.Append(String.Format("{0}: {1}, ", kvp.Key, kvp.Value))
        Next
        Return builder.ToString()
    End Function


    <System.Runtime.CompilerServices.Extension()> _
    Function ToLogString(ByVal source As Exception) As String
        ' Only the first inner exception is shown. When there is none, the middle part is empty.
        Return String.Format("{0} - {1} - {2}", source.Message, source.InnerException?.Message, source.StackTrace)
    End Function

    Public Function Dumper(ByVal value As Object) As String
        ' Serialized as indented JSON for logging.
        Dim result As String = JsonConvert.SerializeObject(value, Formatting.Indented)
        Return result
    End Function

End Module
