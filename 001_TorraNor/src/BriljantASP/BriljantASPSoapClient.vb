Option Strict On
Option Explicit On

' The WCF client for the BriljantASPSoap contract beside it, in the shape a service reference generates
' (the first commit holds only the contract).
Namespace BriljantASP

    Partial Public Class BriljantASPSoapClient
        Inherits System.ServiceModel.ClientBase(Of BriljantASPSoap)
        Implements BriljantASPSoap

        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(binding, remoteAddress)
        End Sub

        Public Function GetData(ByVal strDb As String, ByVal iID As Integer, ByVal strSQL As String) As System.Data.DataTable Implements BriljantASPSoap.GetData
            Return MyBase.Channel.GetData(strDb, iID, strSQL)
        End Function

        Public Function GetDataAsync(ByVal strDb As String, ByVal iID As Integer, ByVal strSQL As String) As System.Threading.Tasks.Task(Of System.Data.DataTable) Implements BriljantASPSoap.GetDataAsync
            Return MyBase.Channel.GetDataAsync(strDb, iID, strSQL)
        End Function
    End Class

End Namespace
