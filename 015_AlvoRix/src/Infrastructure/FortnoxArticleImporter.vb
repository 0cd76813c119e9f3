Namespace Infrastructure
	''' <summary>
	''' This is the type that Fortnox3Importer.Articles hands back.
	''' </summary>
	Public Class FortnoxArticleImporter
		Implements IArticleImporter

	End Class
End Namespace
