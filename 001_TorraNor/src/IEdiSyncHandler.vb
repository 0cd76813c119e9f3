''' <summary>
''' Declares a single parameterless Run operation that implementers carry out when invoked.
''' </summary>
Public Interface IEdiSyncHandler
    Sub Run()
End Interface
