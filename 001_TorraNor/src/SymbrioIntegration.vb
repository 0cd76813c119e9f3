' Declares import and export events and reads an article file's supplier identifier from its first
' line alone.
Imports System.IO

Partial Public Module SymbrioIntegration

    Public Event SymbrioArticleImport As EventHandler(Of SymbrioImportEventArgs)
    Public Event SymbrioInvoiceImport As EventHandler(Of SymbrioImportEventArgs)
    Public Event SymbrioMainProjectExport As EventHandler(Of SymbrioExportEventArgs)
    Public Event SymbrioProjectExport As EventHandler(Of SymbrioExportEventArgs)
    Public Event SymbrioWorkorderExport As EventHandler(Of SymbrioExportEventArgs)

    Private Function GetSupplierIdentificationFromArticleFile(fileFullPath As String) As String
        Dim firstLine As String
        ' Decodes with Encoding.Default, which depends on the platform; on an empty file ReadLine
        ' returns Nothing, which is then passed to SymbrioArticle.
        Using reader As New StreamReader(fileFullPath, System.Text.Encoding.Default)
            firstLine = reader.ReadLine
        End Using
        Dim article = New SymbrioArticle(firstLine)
        Return article.Field("Supplier")
    End Function


End Module
