Imports System.Net.Http.Headers
Imports System.Net.Http
Imports System.ComponentModel
Imports System.Web.Script.Serialization

Partial Module MelroroVismaeEkonomi

    ''' <summary>
    ''' This class should inherit MelroroVismaObject but does not, do to time constraints 
    ''' </summary>
    ''' <remarks>If MelroroVismaObject functions are desired this should be changed</remarks>
    Partial Public Class CustomerInvoiceDraft

        Public Property DeliveryPostalCode As String
        Public Property DeliveryCity As String
        Public Property DeliveryCountryCode As String
        Public Property DeliveryMethodName As String
        Public Property DeliveryTermName As String
        Public Property DeliveryMethodCode As String
        Public Property DeliveryTermCode As String
        Public Property EuThirdParty As Boolean
        Public Property CustomerIsPrivatePerson As Boolean
        Public Property ReverseChargeOnConstructionServices As Boolean

    End Class

    ''' <summary>
    ''' This class should inherit MelroroVismaObject but does not, do to time constraints 
    ''' </summary>
    ''' <remarks>If MelroroVismaObject functions are desired this should be changed</remarks>
    Public Class CustomerInvoiceDraftRow

        Public Property LineNumber As Integer
        Public Property ArticleId As Guid
        Public Property ArticleNumber As String
        Public Property IsTextRow As Boolean
        Public Property Text As String
        Public Property UnitPrice As Double
        Public Property DiscountPercentage As Double
        Public Property Quantity As Double
        Public Property IsWorkCost As Boolean
        Public Property IsVatFree As Boolean
        Public Property CostCenterItemId1 As Guid
        Public Property CostCenterItemId2 As Guid
        Public Property CostCenterItemId3 As Guid

    End Class

    ''' <summary>
    ''' This class should inherit MelroroVismaObject but does not, do to time constraints
    ''' </summary>
    ''' <remarks>If MelroroVismaObject functions are desired this should be changed</remarks>
    Public Class SalesDocumentRotRutReductionPerson

        Public Property Ssn As String
        Public Property Amount As Integer

    End Class

    ''' <summary>
    ''' NOTE: the originating class has a couple of properties that are missing here on account of not being needed here and that not having them can't break the application
    ''' </summary>
    Public Class CustomerInvoiceListItem
        Inherits VismaeEkonomiObject

        Public Property Id As Guid
        Public Property InvoiceNumber As Integer
        Public Property CustomerNumber As String
        Public Property CustomerName As String
        Public Property Type As String
        Public Property InvoiceDate As String
        Public Property DueDate As String
        Public Property RemainingAmount As Double
        Public Property TotalAmount As Double
        Public Property CurrencyCode As String
        Public Property Href As String
        Public Property CustomerInvoiceAddress1 As String
        Public Property CustomerInvoiceAddress2 As String
        Public Property CustomerInvoiceCity As String
        Public Property CustomerInvoicePostalCode As String
        Public Property CustomerInvoiceCountry As String
        Public Property CustomerEmail As String
        Public Property CustomerCellphone As String
        Public Property CustomerReference As String
        Public Property PaymentReferenceNumber As String
        Public Property OurReference As String

        ''' <summary>
        ''' Returns a string with a valid sql statement to insert or update the object into table "imported_invoice"
        ''' </summary>
        ''' <returns>string</returns>
        Public ReadOnly Property ImportUpdateString As String
            Get
                Return MyBase.ImportUpdateString("imported_invoice",
                    New Dictionary(Of String, String) From {
                        {"time_invoicedate", Me.InvoiceDate},
                        {"str_customername", Me.CustomerName},
                        {"str_invoicetype", Me.Type},
                        {"dec_sum", Me.TotalAmount},
                        {"int_canceled", 0}
                    },
                    New Dictionary(Of String, String) From {
                        {"int_documentno", Me.InvoiceNumber},
                        {"int_company", toSQLint(rs1("int_company"))}
                    }
                )
            End Get
        End Property

        ''' <summary>
        ''' Returns a string with a valid sql statement to insert the object into table "imported_invoice"
        ''' </summary>
        ''' <returns>string</returns>
        Public ReadOnly Property ImportInsertString As String
            Get
                Return MyBase.ImportInsertString("imported_invoice",
                    New Dictionary(Of String, String) From {
                        {"time_invoicedate", Me.InvoiceDate},
                        {"str_customername", Me.CustomerName},
                        {"str_invoicetype", Me.Type},
                        {"dec_sum", Me.TotalAmount},
                        {"int_canceled", "0"},
                        {"int_documentno", Me.InvoiceNumber},
                        {"int_company", toSQLint(rs1("int_company"))}
                    })
            End Get
        End Property

        Public Shared Function GetRequestString(fromDate As DateTime) As String

            Return "customerinvoicelistitems?changedFromDate=" & fromDate.ToString("yyy-MM-dd")

        End Function


    End Class

    Partial Public Class CustomerInvoice
        Inherits VismaeEkonomiObject

        <DefaultValue(1)>
        Public Property Id As Guid
        Public Property EuThirdParty As Boolean
        Public Property CurrencyCode As String
        Public Property CreatedByUserId As Guid
        Public Property TotalAmount As Double
        Public Property TotalVatAmount As Double
        Public Property TotalRoundings As Double
        Public Property CustomerId As Guid
        Public Property Rows As List(Of CustomerInvoiceRow)
        Public Property InvoiceDate As String
        Public Property DueDate As String
        Public Property RotReducedInvoicingType As String
        Public Property RotReducedInvoicingAmount As Double
        Public Property RotReducedInvoicingPercent As Double
        Public Property RotReducedInvoicingPropertyName As String
        Public Property RotReducedInvoicingOrgNumber As String
        Public Property Persons As List(Of SalesDocumentRotRutReductionPerson)
        Public Property RotReducedInvoicingAutomaticDistribution As Boolean
        Public Property ElectronicReference As String
        Public Property ElectronicAddress As String
        Public Property EdiServiceDelivererId As String
        Public Property OurReference As String
        Public Property YourReference As String
        Public Property InvoiceCustomerName As String
        Public Property InvoiceAddress1 As String
        Public Property InvoiceAddress2 As String
        Public Property InvoicePostalCode As String
        Public Property InvoiceCity As String
        Public Property InvoiceCountryCode As String
        Public Property DeliveryCustomerName As String
        Public Property DeliveryAddress1 As String

    End Class

End Module
