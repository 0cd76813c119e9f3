' Maps the reply to a sales-invoice posting for XmlSerializer, following the purchase reply but
' with typed messages and a text document number. The root class holds the status, a message
' array, the header and the lines. The small classes below only expose each nested element's child
' values as strings.
Imports System.Xml.Serialization

Namespace Dynamics.Nav.Models.xml
<XmlType(AnonymousType:=True)>
<XmlRoot([Namespace]:="", IsNullable:=False)>
Public Class PostSalesInvoiceResponse

    Private _TransactionStatus As String
    Public Property TransactionStatus As String
        Get
            Return _TransactionStatus
        End Get
        Set(value As String)
            _TransactionStatus = value
        End Set
    End Property

    Private _Messages() As PostSalesInvoiceResponseMessages
    ''' <summary>
    ''' With no XmlArrayItem attribute, each message is expected inside Messages as a child element
    ''' named after its class, PostSalesInvoiceResponseMessages.
    ''' </summary>
    Public Property Messages As PostSalesInvoiceResponseMessages()
        Get
            Return _Messages
        End Get
        Set(value As PostSalesInvoiceResponseMessages())
            _Messages = value
        End Set
    End Property

    Private _Header As PostSalesInvoiceResponseHeader
    Public Property Header As PostSalesInvoiceResponseHeader
        Get
            Return _Header
        End Get
        Set(value As PostSalesInvoiceResponseHeader)
            _Header = value
        End Set
    End Property

    Private _Lines() As PostSalesInvoiceResponseLine
    ''' <summary>
    ''' Same wrapping as the purchase reply, with one Line element per entry inside Lines.
    ''' </summary>
    <XmlArrayItem("Line", IsNullable:=False)>
    Public Property Lines As PostSalesInvoiceResponseLine()
        Get
            Return _Lines
        End Get
        Set(value As PostSalesInvoiceResponseLine())
            _Lines = value
        End Set
    End Property
End Class

<XmlType(AnonymousType:=True)>
Public Class PostSalesInvoiceResponseMessages
    Public Property Message As String
End Class

<XmlType(AnonymousType:=True)>
Public Class PostSalesInvoiceResponseHeader
    ''' <summary>
    ''' Text, as the reply carries it; the caller parses the number.
    ''' </summary>
    Public Property DocumentNo As String
End Class

<XmlType(AnonymousType:=True)>
Public Class PostSalesInvoiceResponseLine
    Public Property LineNo As String
    Public Property Status As String
End Class
End Namespace
