Imports System.Data.OleDb

Partial Module MelroroBriljant

    ' The on-premises imports run the same SQL as the hosted ones (MelroroBriljantASP) over the OleDb
    ' connection. The row keeps the hosted parameter layout; its endpoint parameter holds the OleDb
    ' connection string, with {0} where the Briljant database name (df, dr, dp, dt, ug) goes.
    Private Sub importBriljantOnPremises(aspResourceType As Integer)
        ' The shared flag is set for the length of the hosted handler's run and cleared in
        ' Finally, so a failing import does not leave later hosted rows running in on-premises
        ' mode; because it is module-wide, any other caller of MelroroBriljantASP during the run
        ' would see it as True too.
        MelroroBriljantASP.briljantOnPremises = True
        Try
            MelroroBriljantASP.syncHandlerBriljantASP(aspResourceType)
        Finally
            MelroroBriljantASP.briljantOnPremises = False
        End Try
    End Sub

    ''' <summary>
    ''' Implementing the same BriljantASPSoap contract as the WCF client lets the hosted import code
    ''' take either one, answering GetData from a local OleDb query instead of the web service.
    ''' </summary>
    Public Class BriljantOleDbData
        Implements BriljantASP.BriljantASPSoap

        ''' <summary>
        ''' Kept as a format string with {0} for the database name, so each GetData call can address
        ''' another Briljant database through the same instance.
        ''' </summary>
        Private ReadOnly connectionString As String

        Public Sub New(connectionString As String)
            Me.connectionString = connectionString
        End Sub

        Public Function GetData(strDb As String, iID As Integer, strSQL As String) As DataTable Implements BriljantASP.BriljantASPSoap.GetData
            Dim conn As OleDbConnection = Nothing
            ' The local conn can only change if OpenBriljantConnection takes it ByRef; it stays
            ' Nothing when no connection was made. For example, a string ending "Initial
            ' Catalog={0}" with strDb "df" opens database df. iID plays no part here.
            OpenBriljantConnection(conn, String.Format(connectionString, strDb))
            If conn Is Nothing Then HandleBriljantError("no connection to " & strDb)
            Try
                Dim dt As New DataTable
                Using adapter As New OleDbDataAdapter(strSQL, conn)
                    adapter.Fill(dt)
                End Using
                Return dt
            Finally
                CloseBriljantConnection(conn)
            End Try
        End Function

        ''' <summary>
        ''' Runs GetData synchronously and wraps the table in a completed task, so an exception from
        ''' GetData surfaces at this call and not when the task is awaited.
        ''' </summary>
        Public Function GetDataAsync(strDb As String, iID As Integer, strSQL As String) As Task(Of DataTable) Implements BriljantASP.BriljantASPSoap.GetDataAsync
            Return Task.FromResult(GetData(strDb, iID, strSQL))
        End Function
    End Class

    ''' <summary>
    ''' Each on-premises routine runs the hosted import of the matching ASP resource type, so both
    ''' paths share one set of queries and mappings.
    ''' </summary>
    Sub externalSyncImportBriljantReadbackId()
        importBriljantOnPremises(externalSyncImportBriljantASPReadbackId)
    End Sub

    Sub externalSyncImportBriljantArticle()
        importBriljantOnPremises(externalSyncImportBriljantASPArticle)
    End Sub

    Sub externalSyncImportBriljantCustomer()
        importBriljantOnPremises(externalSyncImportBriljantASPCustomer)
    End Sub

    Sub externalSyncImportBriljantInvoice()
        importBriljantOnPremises(externalSyncImportBriljantASPInvoice)
    End Sub

    Sub externalSyncImportBriljantInvoicePayment()
        importBriljantOnPremises(externalSyncImportBriljantASPInvoicePayment)
    End Sub

    Sub externalSyncImportBriljantPrice()
        importBriljantOnPremises(externalSyncImportBriljantASPPrice)
    End Sub

    Sub externalSyncImportBriljantPricelist()
        importBriljantOnPremises(externalSyncImportBriljantASPPricelist)
    End Sub

    Sub externalSyncImportBriljantSupplierinvoice()
        importBriljantOnPremises(externalSyncImportBriljantASPSupplierinvoice)
    End Sub

    Sub externalSyncImportBriljantSupplierinvoicePayment()
        importBriljantOnPremises(externalSyncImportBriljantASPSupplierinvoicePayment)
    End Sub

    Sub externalSyncImportBriljantVoucher()
        importBriljantOnPremises(externalSyncImportBriljantASPVoucher)
    End Sub

    Sub externalSyncImportBriljantMelroroArticle()
        importBriljantOnPremises(externalSyncImportBriljantASPMelroroArticle)
    End Sub

    Sub externalSyncImportBriljantContact()
        importBriljantOnPremises(externalSyncImportBriljantASPContacts)
    End Sub

    Sub externalSyncImportBriljantSuppliers()
        importBriljantOnPremises(externalSyncImportBriljantASPSuppliers)
    End Sub

    Sub externalSyncImportBriljantProfitCentres()
        importBriljantOnPremises(externalSyncImportBriljantASPProfitCentres)
    End Sub

    Sub externalSyncImportBriljantAccounts()
        importBriljantOnPremises(externalSyncImportBriljantASPAccounts)
    End Sub

    ''' <summary>
    ''' The routine and constant names differ in spelling (Currencys, Currencies), and the contact
    ''' and supplier routines map to the plural ASP constants.
    ''' </summary>
    Sub externalSyncImportBriljantCurrencys()
        importBriljantOnPremises(externalSyncImportBriljantASPCurrencies)
    End Sub

    Sub externalSyncImportBriljantProjects()
        importBriljantOnPremises(externalSyncImportBriljantASPProjects)
    End Sub

End Module
