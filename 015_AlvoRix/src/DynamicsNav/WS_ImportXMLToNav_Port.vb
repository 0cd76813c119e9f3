Imports System.CodeDom.Compiler
Imports System.ServiceModel

Namespace DynamicsNav
'''<remarks/>
<GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>
<ServiceContractAttribute(Namespace:="urn:microsoft-dynamics-schemas/codeunit/WS_ImportXMLToNav",
    ConfigurationName:="DynamicsNav.WS_ImportXMLToNav_Port")>
Public Interface WS_ImportXMLToNav_Port

    ''' <summary>
    ''' Each Action is the contract Namespace, a colon, then the operation name, so a request is
    ''' dispatched by that string; renaming the method alone leaves the Action unchanged.
    ''' </summary>
    <OperationContractAttribute(Action:="urn:microsoft-dynamics-schemas/codeunit/WS_ImportXMLToNav:get_IsSingleInstance",
        ReplyAction:="*")>
    Function get_IsSingleInstance(
        ByVal request As get_IsSingleInstance) As get_IsSingleInstance_Result

    ''' <summary>
    ''' The async method repeats the synchronous Action, so WCF treats the two as one operation.
    ''' ReplyAction "*" accepts any reply action.
    ''' </summary>
    <OperationContractAttribute(Action:="urn:microsoft-dynamics-schemas/codeunit/WS_ImportXMLToNav:get_IsSingleInstance",
        ReplyAction:="*")>
    Function get_IsSingleInstanceAsync(
        ByVal request As get_IsSingleInstance) As System.Threading.Tasks.Task(Of get_IsSingleInstance_Result)

    ''' <summary>
    ''' Request and reply travel as whole message objects, PostSalesInvoiceXml in and
    ''' PostSalesInvoiceXml_Result out, not as loose parameters.
    ''' </summary>
    <OperationContractAttribute(Action:="urn:microsoft-dynamics-schemas/codeunit/WS_ImportXMLToNav:PostSalesInvoiceXml",
        ReplyAction:="*")>
    Function PostSalesInvoiceXml(ByVal request As PostSalesInvoiceXml) As PostSalesInvoiceXml_Result

    ''' <summary>
    ''' Awaiting the returned Task yields the same PostSalesInvoiceXml_Result that the blocking call
    ''' returns, so callers can switch forms without changing how they read the result.
    ''' </summary>
    <OperationContractAttribute(Action:="urn:microsoft-dynamics-schemas/codeunit/WS_ImportXMLToNav:PostSalesInvoiceXml",
        ReplyAction:="*")>
    Function PostSalesInvoiceXmlAsync(
        ByVal request As PostSalesInvoiceXml) As System.Threading.Tasks.Task(Of PostSalesInvoiceXml_Result)

    ''' <summary>
    ''' Follows the same request-object and result-object pattern as the sales invoice call, with
    ''' its own Action suffix.
    ''' </summary>
    <OperationContractAttribute(Action:="urn:microsoft-dynamics-schemas/codeunit/WS_ImportXMLToNav:PostProjectJournalLineXml",
        ReplyAction:="*")>
    Function PostProjectJournalLineXml(ByVal request As PostProjectJournalLineXml) As PostProjectJournalLineXml_Result

    ''' <summary>
    ''' Shares its Action with PostProjectJournalLineXml; changing only one of the pair's Action
    ''' strings makes the two stop describing one operation.
    ''' </summary>
    <OperationContractAttribute(Action:="urn:microsoft-dynamics-schemas/codeunit/WS_ImportXMLToNav:PostProjectJournalLineXml",
        ReplyAction:="*")>
    Function PostProjectJournalLineXmlAsync(
        ByVal request As PostProjectJournalLineXml) As System.Threading.Tasks.Task(Of PostProjectJournalLineXml_Result)

    ''' <summary>
    ''' Project posting takes a PostProjectXml message and answers with PostProjectXml_Result.
    ''' </summary>
    <OperationContractAttribute(Action:="urn:microsoft-dynamics-schemas/codeunit/WS_ImportXMLToNav:PostProjectXml",
        ReplyAction:="*")>
    Function PostProjectXml(ByVal request As PostProjectXml) As PostProjectXml_Result

    ''' <summary>
    ''' Task-based form of PostProjectXml under the identical Action.
    ''' </summary>
    <OperationContractAttribute(Action:="urn:microsoft-dynamics-schemas/codeunit/WS_ImportXMLToNav:PostProjectXml",
        ReplyAction:="*")>
    Function PostProjectXmlAsync(
        ByVal request As PostProjectXml) As System.Threading.Tasks.Task(Of PostProjectXml_Result)

    ''' <summary>
    ''' Purchase invoices use their own message pair, separate from the sales invoice types.
    ''' </summary>
    <OperationContractAttribute(Action:="urn:microsoft-dynamics-schemas/codeunit/WS_ImportXMLToNav:PostPurchaseInvoiceXml",
        ReplyAction:="*")>
    Function PostPurchaseInvoiceXml(ByVal request As PostPurchaseInvoiceXml) As PostPurchaseInvoiceXml_Result

    ''' <summary>
    ''' Task-based twin of PostPurchaseInvoiceXml; any edit to the Action string must be made in
    ''' both declarations.
    ''' </summary>
    <OperationContractAttribute(Action:="urn:microsoft-dynamics-schemas/codeunit/WS_ImportXMLToNav:PostPurchaseInvoiceXml",
        ReplyAction:="*")>
    Function PostPurchaseInvoiceXmlAsync(
        ByVal request As PostPurchaseInvoiceXml) As System.Threading.Tasks.Task(Of PostPurchaseInvoiceXml_Result)

End Interface
End Namespace
