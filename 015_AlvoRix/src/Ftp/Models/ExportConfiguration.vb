' Builds an FTP export setting from one data record. It maps the record's generic string columns
' to the folders, host, credentials, filter predicate and a local post-processing rule. It then
' derives the destination URL from the host and the destination folder.
Namespace Ftp.Models
	Public Class ExportConfiguration
		Inherits BaseFtpConfiguration

		Public Sub New(rs1 As IDataRecord)
			FromFolder = rs1("str_parameter1")
			ToFolder = rs1("str_parameter2")
			Host = rs1("str_parameter3")
			Username = rs1("str_parameter4")
			Password = rs1("str_parameter5")
			Predicate = rs1("str_parameter6")
			' Only the exact text "1" selects Move; any other value selects Delete.
			LocalPostProcessAction = IIf(rs1("str_parameter9") = "1", RemoteFilePostProcessAction.Move, RemoteFilePostProcessAction.Delete)
			LocalFilePostProcessPath = rs1("str_parameter10")

			' An empty destination folder leaves the URL as the bare host. For example, Host "h"
			' with ToFolder "out" gives "h/out", but ToFolder "" gives "h".
			If ToFolder = String.Empty Then
				ToUrl = String.Format("{0}", Host)
			Else
				ToUrl = String.Format("{0}/{1}", Host, ToFolder)
			End If

		End Sub

		Public Property ToUrl As String

		Public Property FromFolder As String
		Public Property ToFolder As String
		Public Property Predicate As String
		Public Property LocalPostProcessAction As RemoteFilePostProcessAction
		Public Property LocalFilePostProcessPath As String
	End Class

End Namespace
