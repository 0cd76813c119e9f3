' Maps price list entries to imported_pricelist: a new record takes the company, Code and Name,
' while SetDataOnEntityInDb later refreshes only the name.
Imports JalraTor
Imports AlvoRix.Dynamics.Nav.Models

Namespace Dynamics.Nav.Actions
    Public Class NavPriceList
        Inherits NavEndpoint

        Public Sub New()
            Me.ResourceName = "PriceList"
        End Sub

        Public Function MapToImportedPricelist(int_company As Integer, properties As Content) As imported_pricelist
            Return New imported_pricelist() With
            {
                .int_company = int_company,
                .str_no = properties("Code"),
                .str_name = properties("Name")
            }
        End Function

        ''' <summary>
        ''' Code and company stay unchanged, so the stored number is never rewritten here.
        ''' </summary>
        Public Sub SetDataOnEntityInDb(properties As Content, entityInDb As imported_pricelist)
            entityInDb.str_name = properties("Name")
        End Sub
    End Class
End Namespace
