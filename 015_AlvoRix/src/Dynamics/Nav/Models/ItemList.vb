' Holds one item record as a flat set of auto-implemented properties with no logic of its own.
' Values are only stored and read, so any mapping or validation happens in the code that fills or
' reads an instance.
Namespace Dynamics.Nav.Models
''' <summary>
''' Friend scope limits the type to its own assembly.
''' </summary>
Friend Class ItemList

    Public Property No As String

    Public Property No_2 As String

    Public Property Description As String

    Public Property Search_Description As String

    Public Property Description_2 As String

    Public Property Gen_Prod_Posting_Group As String

    Public Property Base_Unit_of_Measure As String

    Public Property Inventory_Posting_Group As String

    Public Property Item_Disc_Group As String

    Public Property Unit_Price As Decimal

    Public Property Price_Profit_Calculation As String

    Public Property Profit_Percent As Decimal

    Public Property Costing_Method As String

    Public Property Unit_Cost As Decimal

    Public Property Standard_Cost As Decimal

    Public Property Last_Direct_Cost As Decimal

    Public Property Vendor_No As String

    Public Property Vendor_Item_No As String

    ''' <summary>
    ''' Defaults to False when left unset, so an unfilled instance reads as not blocked.
    ''' </summary>
    Public Property Blocked As Boolean

    ''' <summary>
    ''' This Date is non-nullable, so an unset value reads as Date.MinValue rather than Nothing.
    ''' </summary>
    Public Property Last_Date_Modified As Date

    Public Property Inventory As Decimal

    Public Property Net_Change As Decimal

    Public Property Purchases_Qty As Decimal

    Public Property Sales_Qty As Decimal

    Public Property Positive_Adjmt_Qty As Decimal

    Public Property Negative_Adjmt_Qty As Decimal

    Public Property Purchases_LCY As Decimal

    Public Property Sales_LCY As Decimal

    Public Property Positive_Adjmt_LCY As Decimal

    Public Property Negative_Adjmt_LCY As Decimal

    Public Property COGS_LCY As Decimal

    Public Property VAT_Prod_Posting_Group As String

    Public Property Item_Category_Code As String

    Public Property Product_Group_Code As String

    ''' <summary>
    ''' The filter fields are plain strings; nothing here parses or applies them.
    ''' </summary>
    Public Property Global_Dimension_1_Filter As String

    Public Property Global_Dimension_2_Filter As String

    Public Property Location_Filter As String

    Public Property Drop_Shipment_Filter As String

    Public Property Variant_Filter As String

    Public Property Lot_No_Filter As String

    Public Property Serial_No_Filter As String

    Public Property Date_Filter As String

    ''' <summary>
    ''' Kept as an opaque string and never inspected by this class.
    ''' </summary>
    Public Property ETag As String

End Class
End Namespace
