' Base sync handler whose overridable Execute does nothing unless overridden.
Namespace Fortnox3
Public Class Fortnox3SyncHandler
    Overridable Sub Execute(syncConfig As JalraTor.external_sync_config)

    End Sub
End Class

End Namespace
