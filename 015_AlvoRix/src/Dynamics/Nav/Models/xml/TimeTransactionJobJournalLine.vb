' Holds one journal line as text and flag fields for XmlSerializer, with one child element per
' property named exactly as the property. The constructor gives most String properties "", so they
' serialize as empty elements. Function_Dim2, VehicleDimension and NegativeTime are not set there,
' so they stay Nothing and XmlSerializer omits them from output until a caller assigns them.
' Additional is a Boolean with no Specified or ShouldSerialize member, so it is written every
' time, as "false" unless set. Quantities, costs, prices and dates remain raw strings, and
' converting them is left to callers.
Imports System.Xml.Serialization

Namespace Dynamics.Nav.Models.xml

    ''' <summary>
    ''' Declared as an anonymous XML type, like the invoice line model, so the class name is never
    ''' written. The element name comes from the member that holds the journal line.
    ''' </summary>
    <XmlType(AnonymousType:=True)> _
    Public Class TimeTransactionJobJournalLine

        ''' <summary>
        ''' Reading XML runs this constructor first, so any element from this list that the input
        ''' omits keeps "". The properties left out here keep Nothing instead, and code that reads
        ''' them must allow for that.
        ''' </summary>
        Public Sub New()

            JournalTemplateName = ""
            JournalBatchName = ""
            ' JournalLineNo is a string, so sorting by it is textual: "9" sorts after "10000"
            ' unless the caller converts to numbers.
            JournalLineNo = ""
            ProjectNo = ""
            PostingDate = ""
            DocumentNo = ""
            Type = ""
            No = ""
            Description = ""
            Quantity = ""
            ' UnitCost, TotalCost, UnitPrice and TotalPrice are stored separately, and the class
            ' does not compute totals from Quantity. A caller that changes Quantity must update
            ' the totals itself to keep the written XML consistent.
            UnitCost = ""
            TotalCost = ""
            UnitPrice = ""
            TotalPrice = ""
            ResourceGroupNo = ""
            UnitOfMeasureCode = ""
            ' Chargeable is a String, not a Boolean like Additional, so XmlSerializer copies
            ' whatever text the XML holds rather than requiring "true" or "false". A caller that
            ' sets it chooses the exact text written.
            Chargeable = ""
            Department_Dim1 = ""
            DocumentDate = ""
            ProjectTaskNo = ""
            LineAmount = ""
            Description2 = ""
        End Sub

        Public Property JournalTemplateName() As String
            Get
                Return _JournalTemplateName
            End Get
            Set(ByVal value As String)
                _JournalTemplateName = value
            End Set
        End Property

        Private _JournalTemplateName As String

        Public Property JournalBatchName() As String
            Get
                Return _JournalBatchName
            End Get
            Set(ByVal value As String)
                _JournalBatchName = value
            End Set
        End Property

        Private _JournalBatchName As String

        Public Property JournalLineNo() As String
            Get
                Return _JournalLineNo
            End Get
            Set(ByVal value As String)
                _JournalLineNo = value
            End Set
        End Property

        Private _JournalLineNo As String

        Public Property ProjectNo() As String
            Get
                Return _ProjectNo
            End Get
            Set(ByVal value As String)
                _ProjectNo = value
            End Set
        End Property

        Private _ProjectNo As String

        Public Property PostingDate() As String
            Get
                Return _PostingDate
            End Get
            Set(ByVal value As String)
                _PostingDate = value
            End Set
        End Property

        Private _PostingDate As String

        Public Property DocumentNo() As String
            Get
                Return _DocumentNo
            End Get
            Set(ByVal value As String)
                _DocumentNo = value
            End Set
        End Property

        Private _DocumentNo As String

        Public Property Type() As String
            Get
                Return _Type
            End Get
            Set(ByVal value As String)
                _Type = value
            End Set
        End Property

        Private _Type As String

        Public Property No() As String
            Get
                Return _No
            End Get
            Set(ByVal value As String)
                _No = value
            End Set
        End Property

        Private _No As String

        Public Property Description() As String
            Get
                Return _Description
            End Get
            Set(ByVal value As String)
                _Description = value
            End Set
        End Property

        Private _Description As String

        Public Property Quantity() As String
            Get
                Return _Quantity
            End Get
            Set(ByVal value As String)
                _Quantity = value
            End Set
        End Property

        Private _Quantity As String

        Public Property UnitCost() As String
            Get
                Return _UnitCost
            End Get
            Set(ByVal value As String)
                _UnitCost = value
            End Set
        End Property

        Private _UnitCost As String

        Public Property TotalCost() As String
            Get
                Return _TotalCost
            End Get
            Set(ByVal value As String)
                _TotalCost = value
            End Set
        End Property

        Private _TotalCost As String

        Public Property UnitPrice() As String
            Get
                Return _UnitPrice
            End Get
            Set(ByVal value As String)
                _UnitPrice = value
            End Set
        End Property

        Private _UnitPrice As String

        Public Property TotalPrice() As String
            Get
                Return _TotalPrice
            End Get
            Set(ByVal value As String)
                _TotalPrice = value
            End Set
        End Property

        Private _TotalPrice As String

        Public Property ResourceGroupNo() As String
            Get
                Return _ResourceGroupNo
            End Get
            Set(ByVal value As String)
                _ResourceGroupNo = value
            End Set
        End Property

        Private _ResourceGroupNo As String

        Public Property UnitOfMeasureCode() As String
            Get
                Return _UnitOfMeasureCode
            End Get
            Set(ByVal value As String)
                _UnitOfMeasureCode = value
            End Set
        End Property

        Private _UnitOfMeasureCode As String

        Public Property Chargeable() As String
            Get
                Return _Chargeable
            End Get
            Set(ByVal value As String)
                _Chargeable = value
            End Set
        End Property

        Private _Chargeable As String

        Public Property Department_Dim1() As String
            Get
                Return _Department_Dim1
            End Get
            Set(ByVal value As String)
                _Department_Dim1 = value
            End Set
        End Property

        Private _Department_Dim1 As String

        ''' <summary>
        ''' Function_Dim2 is not initialized in the constructor. It is therefore left out of written
        ''' XML until assigned, while Department_Dim1 appears empty by default.
        ''' </summary>
        Public Property Function_Dim2() As String
            Get
                Return _Function_Dim2
            End Get
            Set(ByVal value As String)
                _Function_Dim2 = value
            End Set
        End Property

        Private _Function_Dim2 As String

        Public Property DocumentDate() As String
            Get
                Return _DocumentDate
            End Get
            Set(ByVal value As String)
                _DocumentDate = value
            End Set
        End Property

        Private _DocumentDate As String

        Public Property ProjectTaskNo() As String
            Get
                Return _ProjectTaskNo
            End Get
            Set(ByVal value As String)
                _ProjectTaskNo = value
            End Set
        End Property

        Private _ProjectTaskNo As String

        Public Property LineAmount() As String
            Get
                Return _LineAmount
            End Get
            Set(ByVal value As String)
                _LineAmount = value
            End Set
        End Property

        Private _LineAmount As String

        Public Property Description2() As String
            Get
                Return _Description2
            End Get
            Set(ByVal value As String)
                _Description2 = value
            End Set
        End Property

        Private _Description2 As String

        ''' <summary>
        ''' XmlSerializer writes this as "true" or "false". On reading it accepts only XML Schema
        ''' boolean text such as "true", "false", "1" or "0"; any other text makes deserialization
        ''' throw.
        ''' </summary>
        Public Property Additional() As Boolean
            Get
                Return _Additional
            End Get
            Set(ByVal value As Boolean)
                _Additional = value
            End Set
        End Property

        Private _Additional As Boolean

        ''' <summary>
        ''' VehicleDimension also starts as Nothing, so it produces an element only after a caller
        ''' assigns it a value, even "".
        ''' </summary>
        Public Property VehicleDimension() As String
            Get
                Return _VehicleDimension
            End Get
            Set(ByVal value As String)
                _VehicleDimension = value
            End Set
        End Property

        Private _VehicleDimension As String

        ''' <summary>
        ''' "true" on the lines that take back an earlier posting; Nothing writes no element.
        ''' </summary>
        Public Property NegativeTime() As String
    End Class
End Namespace
