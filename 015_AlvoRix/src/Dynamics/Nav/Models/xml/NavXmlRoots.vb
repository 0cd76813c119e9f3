Imports System.Xml.Serialization

Namespace Dynamics.Nav.Models.xml

    ''' <summary>
    ''' Root of the project journal payload: repeated JobJournalLine elements directly under
    ''' TimeTransaction.
    ''' </summary>
    <XmlType(AnonymousType:=True)>
    <XmlRoot([Namespace]:="", IsNullable:=False)>
    Public Class TimeTransaction
        <XmlElement("JobJournalLine")>
        Public Property JobJournalLine As TimeTransactionJobJournalLine()
    End Class

    ''' <summary>
    ''' Root of the sales invoice payload, holding one SalesInvoiceHeader.
    ''' </summary>
    <XmlType(AnonymousType:=True)>
    <XmlRoot([Namespace]:="", IsNullable:=False)>
    Public Class SalesInvoiceList
        Public Property SalesInvoiceHeader As SalesInvoiceListSalesInvoiceHeader
    End Class

    ''' <summary>
    ''' Root of the project payload, holding one Project.
    ''' </summary>
    <XmlType(AnonymousType:=True)>
    <XmlRoot([Namespace]:="", IsNullable:=False)>
    Public Class ProjectList
        Public Property Project As ProjectListProject
    End Class

    ''' <summary>
    ''' Root of the purchase invoice payload, holding one PurchaseHeader.
    ''' </summary>
    <XmlType(AnonymousType:=True)>
    <XmlRoot([Namespace]:="", IsNullable:=False)>
    Public Class PurchaseInvoice
        Public Property PurchaseHeader As PurchaseInvoicePurchaseHeader
    End Class

End Namespace
