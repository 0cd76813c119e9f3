' Adds a two-value enumeration, ProjectStorageOption, to the partial MelroroBriljant module.
Imports System.Drawing.Imaging
Imports System.Data.OleDb
Imports System.Dynamic
Imports JalraTor
Imports CalraTo.Upsales
Imports System.Web.Script.Serialization
Imports GalleVik
Imports iTextSharp.text.pdf
Imports IxneTor.Vallera
Imports Melroro.Also
Imports Melroro.EmailSender
Imports Melroro.Postmark


Partial Module MelroroBriljant

    ''' <summary>
    ''' With no explicit values, DtTableTpr is 0, which is also the default for an unassigned
    ''' variable, and DfTableFog is 1.
    ''' </summary>
    Enum ProjectStorageOption
        DtTableTpr
        DfTableFog
    End Enum

End Module
