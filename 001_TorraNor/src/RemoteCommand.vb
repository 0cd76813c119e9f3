''' <summary>
''' Holds a remote command's ids, group, type and creation date; Executed is typed Object.
''' </summary>
Friend Class RemoteCommand
    Public Property Id As Integer
    Public Property SystemId As String
    Public Property Group As Integer
    Public Property CommandType As Integer
    Public Property Created As Date
    Public Property Executed As Object
End Class
