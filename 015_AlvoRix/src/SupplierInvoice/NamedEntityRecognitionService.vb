' Declares the NamedEntityRecognitionService class, which has no members yet.
Imports System.Net.Http
Imports System.Net.Http.Formatting

Namespace SupplierInvoice
Public Class NamedEntityRecognitionService

End Class
End Namespace
