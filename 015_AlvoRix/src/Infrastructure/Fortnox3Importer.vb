' Hands out article importers whose connector exchanges XML and uses this object's Fortnox
' credentials.
Imports FortnoxAPILibrary.ConnectionCredentials
Imports FortnoxAPILibrary.Connectors
Namespace Infrastructure
	Public Class Fortnox3Importer
		Implements IAlvoRix

		Private Property AccessToken As String
		Private Property ClientSecret As String

		Public Function Articles() As FortnoxArticleImporter
			' The credentials are library-wide shared settings, so they are written before the
			' connector is created and replace whatever another caller set.
			FortnoxAPILibrary.ConnectionCredentials.AccessToken = AccessToken
			FortnoxAPILibrary.ConnectionCredentials.ClientSecret = ClientSecret

			Dim c = New ArticleConnector
			c.RequestXml = True
			c.ResponseXml = True
			Return New FortnoxArticleImporter(c)
		End Function
	End Class
End Namespace
