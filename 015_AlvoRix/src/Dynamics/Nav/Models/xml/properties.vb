Imports System.Xml.Serialization

Namespace Dynamics.Nav.Models.xml

    ''' <summary>
    ''' The m:properties element of an OData entry: each property below is a d: element named
    ''' like it. Typed values are wrapper objects carrying the m:type attribute; a property left
    ''' Nothing writes no element.
    ''' </summary>
    <XmlType(AnonymousType:=True, [Namespace]:="http://schemas.microsoft.com/ado/2007/08/dataservices")>
    <XmlRoot("properties", [Namespace]:="http://schemas.microsoft.com/ado/2007/08/dataservices/metadata", IsNullable:=False)>
    Public Class properties
        ''' <summary>
        ''' Each element is named exactly like its property, underscores included, so Post_Code is
        ''' written as d:Post_Code. Renaming a property changes the element sent.
        ''' </summary>
        Public Property No As String
        Public Property Description As String
        Public Property Address As String
        Public Property City As String
        Public Property Contact As String
        Public Property Post_Code As String
        Public Property Bill_to_Customer_No As String
        Public Property Customer_Reference As String
        Public Property Search_Description As String
        Public Property Price_List As String
        Public Property Status As String
        Public Property Global_Dimension_1_Code As String
        Public Property Global_Dimension_2_Code As String
        Public Property Customer_Prospect As String
        Public Property Job_Posting_Group As String
        Public Property Bill_to_Name As String
        Public Property Bill_to_Address As String
        Public Property Bill_to_Address_2 As String
        Public Property Bill_to_City As String
        Public Property Bill_to_Post_Code As String
        Public Property Job_Type As String
        Public Property Skadelidt_Address_1 As String
        Public Property HM_Work_Address As String
        Public Property HM_Work_City As String
        Public Property Skadelidt_Contact_Person As String
        Public Property Skadelidt_E_Mail As String
        Public Property Skadelidt_Telefonnummer As String
        Public Property Skadenummer As String
        Public Property Skadebehandler As String
        Public Property Invoice_Receiver As String
        Public Property BusinessArea As String
        Public Property Project_Manager As String
        Public Property Buy_from_Vendor_Name As String
        Public Property Vendor_Invoice_No As String
        Public Property Document_Type As String
        Public Property Job_No As String
        Public Property Job_Task_No As String
        ''' <summary>
        ''' Typed members use one wrapper class per property. For example, a Creation_Date with type
        ''' "Edm.DateTime" writes a d:Creation_Date element carrying m:type and the date as its
        ''' text.
        ''' </summary>
        Public Property Creation_Date As Creation_Date
        Public Property Finished_Date As Finished_Date
        Public Property Start_Date As Start_Date
        Public Property End_Date As End_Date
        Public Property Starting_Date As Starting_Date
        Public Property Ending_Date As Ending_Date
        Public Property Last_Date_Modified As Last_Date_Modified
        Public Property Document_Date As Document_Date
        Public Property Internal_Project As Internal_Project
        Public Property Fixed_Turnover As Fixed_Turnover
        Public Property Expected_Turnover As Expected_Turnover
        Public Property Amount As Amount
        Public Property Amount_Including_VAT As Amount_Including_VAT
    End Class

    ''' <summary>
    ''' A typed OData value: the text of the element, with its EDM type name (for example
    ''' "Edm.DateTime") in the m:type attribute.
    ''' </summary>
    Public MustInherit Class TypedProperty(Of T)
        ''' <summary>
        ''' The attribute is qualified with the metadata namespace, so it appears as m:type. Leaving
        ''' type as Nothing writes the element with no m:type.
        ''' </summary>
        <XmlAttribute("type", [Namespace]:="http://schemas.microsoft.com/ado/2007/08/dataservices/metadata")>
        Public Property type As String
        ''' <summary>
        ''' XmlText writes Value as the element's whole text: Date in xs:dateTime form, Boolean as
        ''' true or false, and Decimal with a dot separator in any culture.
        ''' </summary>
        <XmlText()>
        Public Property Value As T
    End Class

    ''' <summary>
    ''' The base class is MustInherit, so each typed property needs a concrete subclass that the
    ''' serializer can create. Eight subclasses carry Date, two carry Boolean and three carry
    ''' Decimal.
    ''' </summary>
    Public Class Creation_Date
        Inherits TypedProperty(Of Date)
    End Class
    Public Class Finished_Date
        Inherits TypedProperty(Of Date)
    End Class
    Public Class Start_Date
        Inherits TypedProperty(Of Date)
    End Class
    Public Class End_Date
        Inherits TypedProperty(Of Date)
    End Class
    Public Class Starting_Date
        Inherits TypedProperty(Of Date)
    End Class
    Public Class Ending_Date
        Inherits TypedProperty(Of Date)
    End Class
    Public Class Last_Date_Modified
        Inherits TypedProperty(Of Date)
    End Class
    Public Class Document_Date
        Inherits TypedProperty(Of Date)
    End Class
    ''' <summary>
    ''' Written as the text true or false.
    ''' </summary>
    Public Class Internal_Project
        Inherits TypedProperty(Of Boolean)
    End Class
    Public Class Fixed_Turnover
        Inherits TypedProperty(Of Boolean)
    End Class
    ''' <summary>
    ''' Written with invariant formatting, so 1234.5 becomes the text 1234.5 whatever the machine's
    ''' culture.
    ''' </summary>
    Public Class Expected_Turnover
        Inherits TypedProperty(Of Decimal)
    End Class
    Public Class Amount
        Inherits TypedProperty(Of Decimal)
    End Class
    Public Class Amount_Including_VAT
        Inherits TypedProperty(Of Decimal)
    End Class

End Namespace
