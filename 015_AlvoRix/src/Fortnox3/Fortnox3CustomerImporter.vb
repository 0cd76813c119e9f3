' Sync handler subclass whose constructor and Execute override both have empty bodies.
Namespace Fortnox3
Public Class Fortnox3CustomerImporter
    Inherits Fortnox3SyncHandler

    Public Sub New()

    End Sub

    Public Overrides Sub Execute(syncConfig As JalraTor.external_sync_config)

    End Sub
End Class
End Namespace
