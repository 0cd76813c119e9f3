' Chooses, among the factories given at construction, the one that accepts a sync config and has
' it build the sync object, or returns Nothing when none applies.
Imports MelroroService.Core.SharedKernel.ExternalSync
Imports MelroroService.Core.Types
Imports MelroroService.Core.Types.__ExternalSync

Public Class ExternalSyncStrategy
    Implements IExternalSyncStrategy

    Private ReadOnly _factories() As IExternalSyncFactory

    Public Sub New(ByVal factories() As IExternalSyncFactory)
        Me._factories = factories
    End Sub

    Public Function Create(ByVal externalSyncConfig As ExternalSyncConfig) As IExternalSync Implements IExternalSyncStrategy.Create
        ' SingleOrDefault throws InvalidOperationException if two or more factories apply to the
        ' same config.
        Dim factory = Me._factories.SingleOrDefault(Function(f) f.AppliesTo(externalSyncConfig))

        Return If(factory Is Nothing, Nothing, factory.Create(externalSyncConfig))
    End Function
End Class
