' Supplies shared plumbing for supplier price imports: a subclass's Execute runs the import,
' reports through the Log delegate and uses these helpers against the database named by Dsn.
' GetArticleSupplierValue finds or creates the object_value that names a supplier under a given
' property. UpdateSyncTime and UpdateSyncStatistics write completion time and progress counts back
' onto the external_sync_config row.
Imports JalraTor
Imports JalraTor.Models
Imports System.Data.Entity

Namespace Price
''' <summary>
''' Base for supplier price importers. Each helper opens its own MelroroContext on Dsn and disposes
''' it before returning, so any entity it returns is no longer tracked.
''' </summary>
Public MustInherit Class PriceImportService
    Public Property Dsn As String
    Public Property SyncConfig As external_sync_config
    ''' <summary>
    ''' Log is a public field, not a property, and stays Nothing until a caller assigns it.
    ''' </summary>
    Public Log As Action(Of String)


    Public MustOverride Function Execute() As Boolean

    ''' <summary>
    ''' The lookup matches both name and property id, so the same name under another property is a
    ''' separate row. When no row exists, one with empty text fields, sort 0 and the current time is
    ''' saved and returned, so repeated calls with one name reuse it.
    ''' </summary>
    Public Function GetArticleSupplierValue(articleSupplierProperty As object_property, articleSupplierName As String) As object_value
        Using ctx As New MelroroContext(Dsn)
            Dim articleSupplier = ctx.object_value.FirstOrDefault(Function(ov) ov.str_name = articleSupplierName AndAlso ov.int_property = articleSupplierProperty.id)

            If articleSupplier Is Nothing Then
                articleSupplier = ctx.object_value.Add(New object_value With {.int_property = articleSupplierProperty.id, .str_name = articleSupplierName, .str_cssclass = "", .int_sort = 0, .str_parameter = "", .str_access = "", .time_created = Now, .str_icon = "", .str_xmldata = ""})
                ctx.SaveChanges()
            End If

            Return articleSupplier
        End Using
    End Function

    Public Sub AddUnitToCash(unitcash As Dictionary(Of String, String), enhet As String, articleUnitPropperty As object_property)

    End Sub

    Public Function GetArticleId(artnr As String, articleNumberPrefix As String, articleSupplierValue As Object, articleId As Integer, ByRef articleExists As Boolean) As Integer
        Return Integer.MinValue
    End Function

    Public Sub UpdateArticle(utpris As Double, unitcash As Dictionary(Of String, String), enhet As String, articleId As Integer, benamning As String, inpris As Double, ean As String)

    End Sub

    Public Sub AddArticle(utpris As Double, artnr As String, unitcash As Dictionary(Of String, String), enhet As String, articleNumberPrefix As String, articleSupplierValue As Object, benamning As String, inpris As Double, ean As String)

    End Sub

    Public Function UpdateSyncTime(syncConfig As external_sync_config) As Boolean
        Using ctx As New MelroroContext(Dsn)
            ' Attach marks the entity unchanged with its current values. The field must therefore
            ' be set after Attach so that change tracking sees it and SaveChanges writes it. The
            ' caller's object is changed in place.
            ctx.external_sync_config.Attach(syncConfig)
            syncConfig.time_sync = Now
            ctx.SaveChanges()
            Return True
        End Using
    End Function

    Public Function UpdateSyncStatistics(totalUnits As Integer, processedUnits As Integer, syncConfig As external_sync_config) As Boolean
        Using ctx As New MelroroContext(Dsn)
            ' This uses the same attach-then-set order. Both counts are stored exactly as passed.
            ctx.external_sync_config.Attach(syncConfig)
            syncConfig.int_total_units = totalUnits
            syncConfig.int_processed_units = processedUnits
            ctx.SaveChanges()
            Return True
        End Using
    End Function

End Class

End Namespace
