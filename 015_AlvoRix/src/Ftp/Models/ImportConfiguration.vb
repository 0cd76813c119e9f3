' Builds an FTP import setting from one data record with the same column layout as the export
' setting. Here the post-processing rule applies to remote files, and the code derives a source
' URL instead of a destination URL.
Namespace Ftp.Models
	Public Class ImportConfiguration
		Inherits BaseFtpConfiguration

		Public Sub New(rs1 As IDataRecord)
			FromFolder = rs1("str_parameter1")
			ToFolder = rs1("str_parameter2")
			Host = rs1("str_parameter3")
			Username = rs1("str_parameter4")
			Password = rs1("str_parameter5")
			Predicate = rs1("str_parameter6")
			' Only "1" selects Move; anything else falls back to Delete.
			RemotePostProcessAction = IIf(rs1("str_parameter9") = "1", RemoteFilePostProcessAction.Move, RemoteFilePostProcessAction.Delete)
			RemoteFilePostProcessPath = rs1("str_parameter10")
			' No empty-folder check is made here, so Host "h" with FromFolder "" gives "h/".
			FromUrl = String.Format("{0}/{1}", Host, FromFolder)
		End Sub

		Public Property FromUrl As String
		Public Property Predicate As String
		Public Property FromFolder As String
		Public Property ToFolder As String
		Public Property RemotePostProcessAction As RemoteFilePostProcessAction
		Public Property RemoteFilePostProcessPath As String
	End Class
End Namespace
