' Maps the reply to a purchase-invoice posting onto objects through XmlSerializer. The root
' element is named after the class and has no namespace. It carries a transaction status, an
' untyped messages block, a header and a list of lines. Deserializing the root fills the header
' and line classes below through its properties, which only wrap private fields and do no checks.
Imports System.Xml.Serialization

Namespace Dynamics.Nav.Models.xml
<XmlType(AnonymousType:=True)>
<XmlRoot([Namespace]:="", IsNullable:=False)>
Public Class PostPurchaseInvoiceResponse

    Private transactionStatusField As String

    ''' <summary>
    ''' Typed as Object, so the serializer keeps the messages content without mapping it to a model
    ''' class, and callers must inspect it themselves.
    ''' </summary>
    Private messagesField As Object

    Private headerField As PostPurchaseInvoiceResponseHeader

    Private linesField() As PostPurchaseInvoiceResponseLine

    Public Property TransactionStatus As String
        Get
            Return Me.transactionStatusField
        End Get
        Set(ByVal value As String)
            Me.transactionStatusField = value
        End Set
    End Property

    Public Property Messages As Object
        Get
            Return Me.messagesField
        End Get
        Set(ByVal value As Object)
            Me.messagesField = value
        End Set
    End Property

    Public Property Header As PostPurchaseInvoiceResponseHeader
        Get
            Return Me.headerField
        End Get
        Set(ByVal value As PostPurchaseInvoiceResponseHeader)
            Me.headerField = value
        End Set
    End Property

    ''' <summary>
    ''' Lines arrive wrapped in a Lines element with one Line child each, and IsNullable False means
    ''' a null entry is skipped on output rather than written as a nil element.
    ''' </summary>
    <XmlArrayItem("Line", IsNullable:=False)>
    Public Property Lines() As PostPurchaseInvoiceResponseLine()
        Get
            Return Me.linesField
        End Get
        Set(ByVal value() As PostPurchaseInvoiceResponseLine)
            Me.linesField = value
        End Set
    End Property
End Class

<XmlType(AnonymousType:=True)> _
Public Class PostPurchaseInvoiceResponseHeader

    ''' <summary>
    ''' Parsed as an Integer during deserialization, so the DocumentNo element must hold
    ''' whole-number text or deserialization throws.
    ''' </summary>
    Private documentNoField As Integer

    Private rEKYLNOField As String

    Public Property DocumentNo() As Integer
        Get
            Return Me.documentNoField
        End Get
        Set(ByVal value As Integer)
            Me.documentNoField = value
        End Set
    End Property

    Public Property REKYLNO() As String
        Get
            Return Me.rEKYLNOField
        End Get
        Set(ByVal value As String)
            Me.rEKYLNOField = value
        End Set
    End Property
End Class

<XmlType(AnonymousType:=True)> _
Public Class PostPurchaseInvoiceResponseLine

    Private _LineNo, _Status As String

    Public Property LineNo As String
        Get
            Return _LineNo
        End Get
        Set(value As String)
            _LineNo = value
        End Set
    End Property

    Public Property Status() As String
        Get
            Return _Status
        End Get
        Set(ByVal value As String)
            _Status = value
        End Set
    End Property
End Class


End Namespace
