' Calls the WS_ImportXMLToNav_Port web service contract through a ClientBase channel. It posts XML
' text for sales invoices, purchase invoices, projects and project journal lines, and reads the
' service's IsSingleInstance value. Each operation comes in a sync and an async form. Each form
' has two members: an interface member that hands a prebuilt request message straight to
' MyBase.Channel, and a public wrapper that builds that message from plain arguments and calls the
' interface member through a cast. The constructors only choose where the endpoint, binding and
' address come from, and ClientBase makes the channel when Channel is first used. A call that
' fails on the wire can leave the client Faulted, after which a new instance is needed.
Imports System.ComponentModel
Imports System.ServiceModel

Namespace DynamicsNav

    ''' <summary>
    ''' DebuggerStepThrough makes the debugger step over these methods, so breakpoints for tracing a
    ''' call belong in the calling code.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Class WS_ImportXMLToNav_PortClient
        Inherits System.ServiceModel.ClientBase(Of AlvoRix.DynamicsNav.WS_ImportXMLToNav_Port)
        Implements AlvoRix.DynamicsNav.WS_ImportXMLToNav_Port

        ''' <summary>
        ''' Takes the one endpoint configured for this contract from the application configuration,
        ''' and ClientBase throws if it finds none or more than one.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub

        ''' <summary>
        ''' Uses the endpoint element with this name from the application configuration, including
        ''' its binding and address.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String)
            MyBase.New(endpointConfigurationName)
        End Sub

        ''' <summary>
        ''' Keeps the binding of the named endpoint but sends to remoteAddress instead of the
        ''' configured address.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub

        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub

        ''' <summary>
        ''' Needs no configuration file, because the caller supplies both the binding and the
        ''' address.
        ''' </summary>
        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(binding, remoteAddress)
        End Sub

        ''' <summary>
        ''' Interface member that passes an already built request message to the channel unchanged.
        ''' EditorBrowsable Advanced hides it from IntelliSense, so callers normally use the public
        ''' wrapper named after the operation.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function DynamicsNav_WS_ImportXMLToNav_Port_get_IsSingleInstance(ByVal request As AlvoRix.DynamicsNav.get_IsSingleInstance) As AlvoRix.DynamicsNav.get_IsSingleInstance_Result Implements AlvoRix.DynamicsNav.WS_ImportXMLToNav_Port.get_IsSingleInstance
            Return MyBase.Channel.get_IsSingleInstance(request)
        End Function

        ''' <summary>
        ''' The request message carries no fields, so an empty instance is sent and only the
        ''' returned Boolean is kept.
        ''' </summary>
        Public Function get_IsSingleInstance() As Boolean
            Dim inValue As AlvoRix.DynamicsNav.get_IsSingleInstance = New AlvoRix.DynamicsNav.get_IsSingleInstance()
            ' The cast routes the call to the interface member, which this class implements under
            ' a longer name. The public methods named like the operation take other parameters and
            ' would not resolve to it.
            Dim retVal As AlvoRix.DynamicsNav.get_IsSingleInstance_Result = CType(Me,AlvoRix.DynamicsNav.WS_ImportXMLToNav_Port).get_IsSingleInstance(inValue)
            Return retVal.return_value
        End Function

        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function DynamicsNav_WS_ImportXMLToNav_Port_get_IsSingleInstanceAsync(ByVal request As AlvoRix.DynamicsNav.get_IsSingleInstance) As System.Threading.Tasks.Task(Of AlvoRix.DynamicsNav.get_IsSingleInstance_Result) Implements AlvoRix.DynamicsNav.WS_ImportXMLToNav_Port.get_IsSingleInstanceAsync
            ' The channel's task is returned as it is, without being awaited here.
            Return MyBase.Channel.get_IsSingleInstanceAsync(request)
        End Function

        ''' <summary>
        ''' Unlike the sync form, the returned task yields the whole result message, so the caller
        ''' must read return_value after awaiting it.
        ''' </summary>
        Public Function get_IsSingleInstanceAsync() As System.Threading.Tasks.Task(Of AlvoRix.DynamicsNav.get_IsSingleInstance_Result)
            Dim inValue As AlvoRix.DynamicsNav.get_IsSingleInstance = New AlvoRix.DynamicsNav.get_IsSingleInstance()
            Return CType(Me,AlvoRix.DynamicsNav.WS_ImportXMLToNav_Port).get_IsSingleInstanceAsync(inValue)
        End Function

        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function DynamicsNav_WS_ImportXMLToNav_Port_PostSalesInvoiceXml(ByVal request As AlvoRix.DynamicsNav.PostSalesInvoiceXml) As AlvoRix.DynamicsNav.PostSalesInvoiceXml_Result Implements AlvoRix.DynamicsNav.WS_ImportXMLToNav_Port.PostSalesInvoiceXml
            Return MyBase.Channel.PostSalesInvoiceXml(request)
        End Function

        ''' <summary>
        ''' Sends txtXml as given, without checking that it is well formed, and returns the
        ''' service's string reply unchanged. A fault from the service or the transport surfaces as
        ''' an exception from this call.
        ''' </summary>
        Public Function PostSalesInvoiceXml(ByVal txtXml As String) As String
            Dim inValue As AlvoRix.DynamicsNav.PostSalesInvoiceXml = New AlvoRix.DynamicsNav.PostSalesInvoiceXml()
            inValue.txtXml = txtXml
            Dim retVal As AlvoRix.DynamicsNav.PostSalesInvoiceXml_Result = CType(Me,AlvoRix.DynamicsNav.WS_ImportXMLToNav_Port).PostSalesInvoiceXml(inValue)
            Return retVal.return_value
        End Function

        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function DynamicsNav_WS_ImportXMLToNav_Port_PostSalesInvoiceXmlAsync(ByVal request As AlvoRix.DynamicsNav.PostSalesInvoiceXml) As System.Threading.Tasks.Task(Of AlvoRix.DynamicsNav.PostSalesInvoiceXml_Result) Implements AlvoRix.DynamicsNav.WS_ImportXMLToNav_Port.PostSalesInvoiceXmlAsync
            Return MyBase.Channel.PostSalesInvoiceXmlAsync(request)
        End Function

        ''' <summary>
        ''' Wraps txtXml the same way as PostSalesInvoiceXml but returns the pending task of the
        ''' result message, not the unwrapped string.
        ''' </summary>
        Public Function PostSalesInvoiceXmlAsync(ByVal txtXml As String) As System.Threading.Tasks.Task(Of AlvoRix.DynamicsNav.PostSalesInvoiceXml_Result)
            Dim inValue As AlvoRix.DynamicsNav.PostSalesInvoiceXml = New AlvoRix.DynamicsNav.PostSalesInvoiceXml()
            inValue.txtXml = txtXml
            Return CType(Me,AlvoRix.DynamicsNav.WS_ImportXMLToNav_Port).PostSalesInvoiceXmlAsync(inValue)
        End Function

        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function DynamicsNav_WS_ImportXMLToNav_Port_PostProjectJournalLineXml(ByVal request As AlvoRix.DynamicsNav.PostProjectJournalLineXml) As AlvoRix.DynamicsNav.PostProjectJournalLineXml_Result Implements AlvoRix.DynamicsNav.WS_ImportXMLToNav_Port.PostProjectJournalLineXml
            Return MyBase.Channel.PostProjectJournalLineXml(request)
        End Function

        ''' <summary>
        ''' Uses the same request and reply pattern as PostSalesInvoiceXml for the
        ''' PostProjectJournalLineXml operation, and the service defines what the returned text
        ''' means.
        ''' </summary>
        Public Function PostProjectJournalLineXml(ByVal txtXml As String) As String
            Dim inValue As AlvoRix.DynamicsNav.PostProjectJournalLineXml = New AlvoRix.DynamicsNav.PostProjectJournalLineXml()
            inValue.txtXml = txtXml
            Dim retVal As AlvoRix.DynamicsNav.PostProjectJournalLineXml_Result = CType(Me,AlvoRix.DynamicsNav.WS_ImportXMLToNav_Port).PostProjectJournalLineXml(inValue)
            Return retVal.return_value
        End Function

        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function DynamicsNav_WS_ImportXMLToNav_Port_PostProjectJournalLineXmlAsync(ByVal request As AlvoRix.DynamicsNav.PostProjectJournalLineXml) As System.Threading.Tasks.Task(Of AlvoRix.DynamicsNav.PostProjectJournalLineXml_Result) Implements AlvoRix.DynamicsNav.WS_ImportXMLToNav_Port.PostProjectJournalLineXmlAsync
            Return MyBase.Channel.PostProjectJournalLineXmlAsync(request)
        End Function

        ''' <summary>
        ''' Async form of PostProjectJournalLineXml, so return_value must be read from the awaited
        ''' result.
        ''' </summary>
        Public Function PostProjectJournalLineXmlAsync(ByVal txtXml As String) As System.Threading.Tasks.Task(Of AlvoRix.DynamicsNav.PostProjectJournalLineXml_Result)
            Dim inValue As AlvoRix.DynamicsNav.PostProjectJournalLineXml = New AlvoRix.DynamicsNav.PostProjectJournalLineXml()
            inValue.txtXml = txtXml
            Return CType(Me,AlvoRix.DynamicsNav.WS_ImportXMLToNav_Port).PostProjectJournalLineXmlAsync(inValue)
        End Function

        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function DynamicsNav_WS_ImportXMLToNav_Port_PostProjectXml(ByVal request As AlvoRix.DynamicsNav.PostProjectXml) As AlvoRix.DynamicsNav.PostProjectXml_Result Implements AlvoRix.DynamicsNav.WS_ImportXMLToNav_Port.PostProjectXml
            Return MyBase.Channel.PostProjectXml(request)
        End Function

        ''' <summary>
        ''' Posts project XML through the PostProjectXml operation and returns its return_value
        ''' text.
        ''' </summary>
        Public Function PostProjectXml(ByVal txtXml As String) As String
            Dim inValue As AlvoRix.DynamicsNav.PostProjectXml = New AlvoRix.DynamicsNav.PostProjectXml()
            inValue.txtXml = txtXml
            Dim retVal As AlvoRix.DynamicsNav.PostProjectXml_Result = CType(Me,AlvoRix.DynamicsNav.WS_ImportXMLToNav_Port).PostProjectXml(inValue)
            Return retVal.return_value
        End Function

        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function DynamicsNav_WS_ImportXMLToNav_Port_PostProjectXmlAsync(ByVal request As AlvoRix.DynamicsNav.PostProjectXml) As System.Threading.Tasks.Task(Of AlvoRix.DynamicsNav.PostProjectXml_Result) Implements AlvoRix.DynamicsNav.WS_ImportXMLToNav_Port.PostProjectXmlAsync
            Return MyBase.Channel.PostProjectXmlAsync(request)
        End Function

        ''' <summary>
        ''' Async form of PostProjectXml, so the caller unwraps return_value from the task result.
        ''' </summary>
        Public Function PostProjectXmlAsync(ByVal txtXml As String) As System.Threading.Tasks.Task(Of AlvoRix.DynamicsNav.PostProjectXml_Result)
            Dim inValue As AlvoRix.DynamicsNav.PostProjectXml = New AlvoRix.DynamicsNav.PostProjectXml()
            inValue.txtXml = txtXml
            Return CType(Me,AlvoRix.DynamicsNav.WS_ImportXMLToNav_Port).PostProjectXmlAsync(inValue)
        End Function

        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function DynamicsNav_WS_ImportXMLToNav_Port_PostPurchaseInvoiceXml(ByVal request As AlvoRix.DynamicsNav.PostPurchaseInvoiceXml) As AlvoRix.DynamicsNav.PostPurchaseInvoiceXml_Result Implements AlvoRix.DynamicsNav.WS_ImportXMLToNav_Port.PostPurchaseInvoiceXml
            Return MyBase.Channel.PostPurchaseInvoiceXml(request)
        End Function

        ''' <summary>
        ''' Posts purchase invoice XML through the PostPurchaseInvoiceXml operation and returns its
        ''' return_value text.
        ''' </summary>
        Public Function PostPurchaseInvoiceXml(ByVal txtXml As String) As String
            Dim inValue As AlvoRix.DynamicsNav.PostPurchaseInvoiceXml = New AlvoRix.DynamicsNav.PostPurchaseInvoiceXml()
            inValue.txtXml = txtXml
            Dim retVal As AlvoRix.DynamicsNav.PostPurchaseInvoiceXml_Result = CType(Me,AlvoRix.DynamicsNav.WS_ImportXMLToNav_Port).PostPurchaseInvoiceXml(inValue)
            Return retVal.return_value
        End Function

        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Function DynamicsNav_WS_ImportXMLToNav_Port_PostPurchaseInvoiceXmlAsync(ByVal request As AlvoRix.DynamicsNav.PostPurchaseInvoiceXml) As System.Threading.Tasks.Task(Of AlvoRix.DynamicsNav.PostPurchaseInvoiceXml_Result) Implements AlvoRix.DynamicsNav.WS_ImportXMLToNav_Port.PostPurchaseInvoiceXmlAsync
            Return MyBase.Channel.PostPurchaseInvoiceXmlAsync(request)
        End Function

        ''' <summary>
        ''' Async form of PostPurchaseInvoiceXml, which hands back the channel task directly like
        ''' the other async wrappers.
        ''' </summary>
        Public Function PostPurchaseInvoiceXmlAsync(ByVal txtXml As String) As System.Threading.Tasks.Task(Of AlvoRix.DynamicsNav.PostPurchaseInvoiceXml_Result)
            Dim inValue As AlvoRix.DynamicsNav.PostPurchaseInvoiceXml = New AlvoRix.DynamicsNav.PostPurchaseInvoiceXml()
            inValue.txtXml = txtXml
            Return CType(Me,AlvoRix.DynamicsNav.WS_ImportXMLToNav_Port).PostPurchaseInvoiceXmlAsync(inValue)
        End Function
    End Class
End Namespace
