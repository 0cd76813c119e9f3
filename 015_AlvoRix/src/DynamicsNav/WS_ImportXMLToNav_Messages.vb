Imports System.ServiceModel

Namespace DynamicsNav
    ' Message contracts of the WS_ImportXMLToNav port: each request wraps one XML text (txtXml),
    ' each reply one return_value, in the codeunit's namespace.

    <MessageContract(WrapperName:="get_IsSingleInstance", WrapperNamespace:="urn:microsoft-dynamics-schemas/codeunit/WS_ImportXMLToNav", IsWrapped:=True)>
    Public Class get_IsSingleInstance
    End Class

    ''' <summary>
    ''' The reply to get_IsSingleInstance wraps a single Boolean return_value. The request class
    ''' above declares no body members, so its wrapper element is sent empty.
    ''' </summary>
    <MessageContract(WrapperName:="get_IsSingleInstance_Result", WrapperNamespace:="urn:microsoft-dynamics-schemas/codeunit/WS_ImportXMLToNav", IsWrapped:=True)>
    Public Class get_IsSingleInstance_Result
        ''' <summary>
        ''' Order 0 puts this member first in the body, and it is the only member the reply has.
        ''' </summary>
        <MessageBodyMember(Namespace:="urn:microsoft-dynamics-schemas/codeunit/WS_ImportXMLToNav", Order:=0)>
        Public return_value As Boolean
    End Class

    ''' <summary>
    ''' Each request below inherits this one txtXml field instead of declaring its own, so its name,
    ''' namespace and order are set in this one place.
    ''' </summary>
    Public MustInherit Class XmlTextRequest
        ''' <summary>
        ''' The XML document travels as a string in this member, not as nested XML elements.
        ''' </summary>
        <MessageBodyMember(Namespace:="urn:microsoft-dynamics-schemas/codeunit/WS_ImportXMLToNav", Order:=0)>
        Public txtXml As String
    End Class

    ''' <summary>
    ''' Each reply below inherits this string return_value, which holds whatever text the codeunit
    ''' answers.
    ''' </summary>
    Public MustInherit Class XmlTextResult
        <MessageBodyMember(Namespace:="urn:microsoft-dynamics-schemas/codeunit/WS_ImportXMLToNav", Order:=0)>
        Public return_value As String
    End Class

    ''' <summary>
    ''' The WrapperName matches the operation name, and the wrapper element is written in the
    ''' codeunit's namespace. Each request is paired with a reply whose name adds _Result.
    ''' </summary>
    <MessageContract(WrapperName:="PostSalesInvoiceXml", WrapperNamespace:="urn:microsoft-dynamics-schemas/codeunit/WS_ImportXMLToNav", IsWrapped:=True)>
    Public Class PostSalesInvoiceXml
        Inherits XmlTextRequest
    End Class

    <MessageContract(WrapperName:="PostSalesInvoiceXml_Result", WrapperNamespace:="urn:microsoft-dynamics-schemas/codeunit/WS_ImportXMLToNav", IsWrapped:=True)>
    Public Class PostSalesInvoiceXml_Result
        Inherits XmlTextResult
    End Class

    ''' <summary>
    ''' Shares the txtXml body of XmlTextRequest. Only the wrapper name separates it from the other
    ''' requests.
    ''' </summary>
    <MessageContract(WrapperName:="PostProjectJournalLineXml", WrapperNamespace:="urn:microsoft-dynamics-schemas/codeunit/WS_ImportXMLToNav", IsWrapped:=True)>
    Public Class PostProjectJournalLineXml
        Inherits XmlTextRequest
    End Class

    <MessageContract(WrapperName:="PostProjectJournalLineXml_Result", WrapperNamespace:="urn:microsoft-dynamics-schemas/codeunit/WS_ImportXMLToNav", IsWrapped:=True)>
    Public Class PostProjectJournalLineXml_Result
        Inherits XmlTextResult
    End Class

    ''' <summary>
    ''' Shares the txtXml body of XmlTextRequest. Only the wrapper name separates it from the other
    ''' requests.
    ''' </summary>
    <MessageContract(WrapperName:="PostProjectXml", WrapperNamespace:="urn:microsoft-dynamics-schemas/codeunit/WS_ImportXMLToNav", IsWrapped:=True)>
    Public Class PostProjectXml
        Inherits XmlTextRequest
    End Class

    <MessageContract(WrapperName:="PostProjectXml_Result", WrapperNamespace:="urn:microsoft-dynamics-schemas/codeunit/WS_ImportXMLToNav", IsWrapped:=True)>
    Public Class PostProjectXml_Result
        Inherits XmlTextResult
    End Class

    ''' <summary>
    ''' Shares the txtXml body of XmlTextRequest. Only the wrapper name separates it from the other
    ''' requests.
    ''' </summary>
    <MessageContract(WrapperName:="PostPurchaseInvoiceXml", WrapperNamespace:="urn:microsoft-dynamics-schemas/codeunit/WS_ImportXMLToNav", IsWrapped:=True)>
    Public Class PostPurchaseInvoiceXml
        Inherits XmlTextRequest
    End Class

    <MessageContract(WrapperName:="PostPurchaseInvoiceXml_Result", WrapperNamespace:="urn:microsoft-dynamics-schemas/codeunit/WS_ImportXMLToNav", IsWrapped:=True)>
    Public Class PostPurchaseInvoiceXml_Result
        Inherits XmlTextResult
    End Class

End Namespace
