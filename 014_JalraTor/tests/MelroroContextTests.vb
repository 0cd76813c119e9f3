Imports System.Data.Entity
Imports System.Data.Entity.Infrastructure
Imports JalraTor.Models

Public Class MelroroContextTests

    ' Builds the model for SQL Server 2008 without asking a server for its version, so no
    ' connection is opened.
    Private Class NoServerConfiguration
        Inherits DbConfiguration
        Public Sub New()
            SetManifestTokenResolver(New NoServerTokenResolver())
        End Sub
    End Class

    Private Class NoServerTokenResolver
        Implements IManifestTokenResolver
        Public Function ResolveManifestToken(connection As Common.DbConnection) As String Implements IManifestTokenResolver.ResolveManifestToken
            Return "2008"
        End Function
    End Class

    Shared Sub New()
        DbConfiguration.SetConfiguration(New NoServerConfiguration())
    End Sub

    <Fact>
    Public Sub Context_maps_entities_to_the_existing_tables()
        Using ctx As New MelroroContext("Data Source=127.0.0.1;Initial Catalog=melroro;Integrated Security=False;User ID=u;Password=p")
            Dim sql = ctx.external_sync_config.Where(Function(c) c.id = 7).ToString()
            Assert.Contains("FROM [dbo].[external_sync_config] AS [Extent1]", sql)
            Assert.Contains("[Extent1].[str_parameter1]", sql)

            ' The single-word class carries its table name; without it the name would be pluralised.
            Dim articleSql = ctx.article.Where(Function(a) a.str_no = "A1").ToString()
            Assert.Contains("FROM [dbo].[article] AS [Extent1]", articleSql)
            Assert.Contains("FROM [dbo].[imported_price]", ctx.imported_price.ToString())
        End Using
    End Sub

End Class
