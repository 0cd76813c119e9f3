' Numbers the kinds of exportable object from zero in declaration order, so the first member is 0
' and the last, Timereport, is 8.
Namespace Dynamics.Nav.Actions
''' <summary>
''' Exportable object from NAV
''' </summary>
Public Enum ExportObjectType
    externalSyncObjecttypeCustomer = 0
    externalSyncObjecttypeProject
    externalSyncObjecttypeInvoice
    externalSyncObjecttypeSupplierinvoice
    externalSynkObjectTypeSupplier
    externalSynkObjectTypeAkcsOwner
    externalSynkObjectTypeAccrual
    externalSyncObjectTypeWorkorder
    externalSyncObjectTypeTimereport
End Enum
End Namespace
