' Declares the service contract for the "Briljant" SOAP namespace, with one GetData operation that
' takes strDb, iID and strSQL and returns a DataTable. It offers both a blocking form and a
' Task-returning form of that operation.
Option Strict On
Option Explicit On


Namespace BriljantASP
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.ServiceContractAttribute(Namespace:="Briljant", ConfigurationName:="BriljantASP.BriljantASPSoap")>  _
    Public Interface BriljantASPSoap
        
        <System.ServiceModel.OperationContractAttribute(Action:="Briljant/GetData", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function GetData(ByVal strDb As String, ByVal iID As Integer, ByVal strSQL As String) As System.Data.DataTable
        
        ''' <summary>
        ''' Shares the Action of GetData, so both methods map to the same operation on the wire.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="Briljant/GetData", ReplyAction:="*")>  _
        Function GetDataAsync(ByVal strDb As String, ByVal iID As Integer, ByVal strSQL As String) As System.Threading.Tasks.Task(Of System.Data.DataTable)
    End Interface
    
End Namespace
