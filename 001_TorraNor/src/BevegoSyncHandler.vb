' Imports Bevego EDI files for one configured sync job. Each file in a source folder is validated,
' then its header and rows are written over one shared connection, its prices are updated and the
' file is moved to history. Errors are logged file by file.
Imports System.Data.SqlClient
Imports System.IO

Public Class BevegoSyncHandler
    Implements IEdiSyncHandler

    ReadOnly _rs As SqlDataReader
    ReadOnly _dsn As String

    Public Sub New(ByVal rs As SqlDataReader, ByVal dsn As String)
        _rs = rs
        _dsn = dsn
    End Sub

    Public Sub Run() Implements IEdiSyncHandler.Run

        Using cnn As New SqlConnection(dsn)
        cnn.Open()

        Dim identityParameter = rs1("str_parameter1")
        Dim source = rs1("str_parameter2")
        ' An empty third parameter keeps -1, which later stores Nothing as the supplier number.
        Dim ansvarigId As Integer = -1

        If rs1("str_parameter3") <> "" Then
            ansvarigId = Integer.Parse(rs1("str_parameter3"))
        End If


        Dim supplierName As String = ResolveSupplierName(ansvarigId, "Bevego")

        For Each filePath As String In Directory.GetFiles(CStr(source))
            Try
                Dim header As New BevegoEdiHeader()
                If ValidateEdiFile(filePath, CStr(identityParameter), "7300293819028", header, False) Then
                    header.ArticleSupplierNumber = IIf(ansvarigId < 0, Nothing, ansvarigId)
                    header.Suppliername = supplierName
                    Dim rows As List(Of EdiRow) = ReadEdiLines(filePath, EdiSupplier.Bevego, False, "OrderRows")
                    ' The header is inserted before its lines and before UpdatePrices reads
                    ' header.Id.
                    header.Insert(cnn)
                    header.InsertLines(cnn, rows)

                    UpdatePrices(header.Id)
                    MoveFileToHistoryFolder(filePath)
                End If
            Catch ex As Exception
                log(String.Format("Error EDI {0}: ", "BevegoSyncHandler") + ex.Message)
            End Try
        Next

        cnn.Close()
        End Using


    End Sub


End Class
