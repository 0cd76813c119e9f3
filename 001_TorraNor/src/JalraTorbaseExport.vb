Namespace JalraTorbaseExport

    ''' <summary>
    ''' The dispatcher hands every row to this export beside the C# parts' handlers. The first commit
    ''' holds nothing of what it does, so it acts on no resource type (see README).
    ''' </summary>
    Public Class SyncHandler
        Public Shared Sub Run(dsn As String, config As JalraTor.EntityFramework.external_sync_config)
        End Sub
    End Class

End Namespace
