' Ensures the shared pdftopng folder exists under the web base path, then returns.
Imports System.IO

Module MelroroPdfToPng
    Public Sub pdftopngmainloop()

        Dim basepath = system_basepath_web

        Dim basedir = "shared\pdftopng\"

        If Not Directory.Exists(basepath & basedir) Then Directory.CreateDirectory(basepath & basedir)

    End Sub
End Module
