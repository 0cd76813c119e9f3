Namespace Infrastructure
	''' <summary>
	''' This is the type that Fortnox3Importer.Articles hands back.
	''' </summary>
	Public Class FortnoxArticleImporter
		Implements IArticleImporter

		''' <summary>
		''' The article connector that Fortnox3Importer.Articles configured.
		''' </summary>
		Public ReadOnly Property Connector As FortnoxAPILibrary.Connectors.ArticleConnector

		Public Sub New(connector As FortnoxAPILibrary.Connectors.ArticleConnector)
			Me.Connector = connector
		End Sub
	End Class
End Namespace
