Imports JalraTor
Imports AlvoRix.Dynamics.Nav.Models

Namespace Dynamics.Nav.Actions
    ''' <summary>
    ''' Project import. The project number becomes str_code_of_project and is not changed on update.
    ''' </summary>
    Public Class NavJobProjectList
        Inherits NavEndpoint

        ''' <summary>
        ''' Defaults to 1000 records per page.
        ''' </summary>
        Public Sub New(Optional maxItemsPerPage As Integer = 1000)
            ' Both values are assigned to properties of the NavEndpoint base. maxItemsPerPage is
            ' passed through unchecked, so zero or negative values reach the base unchanged.
            Me.ResourceName = "JobProjectList"
            Me.MaxItemsPerPage = maxItemsPerPage
        End Sub

        ''' <summary>
        ''' Builds a new record from one row of content looked up by service field names. The
        ''' company comes from the caller, not from the row.
        ''' </summary>
        Public Function MapToImportedProject(int_company As Integer, properties As Content) As imported_project
            ' Start dates keep only their first 10 characters, the yyyy-MM-dd part. An end date
            ' whose first 10 characters equal Date.MinValue formatted invariantly ("0001-01-01")
            ' is stored as an empty string. int_closed becomes 1 when Blocked holds any
            ' non-whitespace text, otherwise 0. IIf evaluates both branches and returns Object.
            Return New imported_project() With
            {
                .int_company = int_company,
                .str_code_of_project = properties("No"),
                .str_name = properties("Description"),
                .str_date_of_beginning = Left(properties("Starting_Date"), 10),
                .str_date_of_end = Left(IIf(Left(properties("Ending_Date"), 10) = Date.MinValue.ToString("yyyy-MM-dd", System.Globalization.CultureInfo.InvariantCulture), "", properties("Ending_Date")), 10),
                .str_responsible_of_project = properties("Person_Responsible"),
                .str_customer_number = properties("Bill_to_Customer_No"),
                .str_customer_name = properties("Bill_to_Name"),
                .str_customer_order_number = properties("External_Project_No"),
                .str_customer_reference_name = "",
                .str_telephone = properties("Prescriber_Phone_No"),
                .int_closed = IIf(properties("Blocked").Trim = "", 0, 1)
            }
        End Function

        ''' <summary>
        ''' Refreshes every mapped field except company and project number. The customer reference
        ''' name is always cleared.
        ''' </summary>
        Public Sub SetDataOnEntryInDb(properties As Content, importedProject As imported_project)
            ' These assignments mirror MapToImportedProject field for field. A change to one
            ' mapping must be made in both places, or inserted and updated records will differ.
            importedProject.str_name = properties("Description")
            importedProject.str_date_of_beginning = Left(properties("Starting_Date"), 10)
            ' The same Date.MinValue test applies here, so an update can turn a stored end date
            ' back into an empty string.
            importedProject.str_date_of_end = Left(IIf(Left(properties("Ending_Date"), 10) = Date.MinValue.ToString("yyyy-MM-dd", System.Globalization.CultureInfo.InvariantCulture), "", properties("Ending_Date")), 10)
            importedProject.str_responsible_of_project = properties("Person_Responsible")
            importedProject.str_customer_number = properties("Bill_to_Customer_No")
            importedProject.str_customer_name = properties("Bill_to_Name")
            importedProject.str_customer_order_number = properties("External_Project_No")
            importedProject.str_customer_reference_name = ""
            importedProject.str_telephone = properties("Prescriber_Phone_No")
            ' A Blocked value of spaces only counts as open (0), because of the Trim.
            importedProject.int_closed = IIf(properties("Blocked").Trim = "", 0, 1)
        End Sub

    End Class
End Namespace
