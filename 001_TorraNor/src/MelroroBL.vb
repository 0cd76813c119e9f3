Imports AlvoRix
Imports JalraTor
Imports JalraTor.tblCirix
Imports System.Web.Script.Serialization
Imports Melroro.Also
Imports Melroro.EmailSender
Imports JalraTor.tblBatchrundor
Imports System.Web
Imports TorraNor.ExtensionMethods

Imports TorraNor.cityworksServices

Partial Module MelroroBL

    ''' <summary>
    ''' Module-level Dim is private to MelroroBL; typed Object, so it accepts any value.
    ''' </summary>
    Dim lastbldsn As Object = ""

End Module
