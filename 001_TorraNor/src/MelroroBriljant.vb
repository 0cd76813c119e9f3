' Adds a module-level field, initially an empty string, to the partial MelroroBriljant module.
Imports JalraTor
Imports System.Data.SqlClient
Imports AlvoRix.Braviweb.BraviService
Imports System.Xml.Serialization
Imports System.Web
Imports System.Reflection
Imports System.ServiceModel
Imports System.Security.Cryptography.X509Certificates
Imports System.Web.UI.WebControls


Partial Module MelroroBriljant

    ''' <summary>
    ''' Dim makes this field private, so only code in this module's partial declarations can reach
    ''' it.
    ''' </summary>
    Dim lastBriljantDSN = ""

End Module
