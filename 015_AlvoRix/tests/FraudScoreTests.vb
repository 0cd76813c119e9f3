Imports System.Data.SqlClient
Imports System.Text.RegularExpressions
Imports AlvoRix.SupplierInvoice

''' <summary>
''' The fraud score of an invoice's numbers against supplier_fraud_list, on the SQL Server stand-in
''' (stubs/SqlServer/standin.sh starts it; STANDIN_DSN overrides where it listens).
''' </summary>
Public Class FraudScoreTests

    Private Shared ReadOnly Property Dsn As String
        Get
            Return If(Environment.GetEnvironmentVariable("STANDIN_DSN"), "Data Source=127.0.0.1,14330;Initial Catalog=melroro;User ID=sa;Password=standin")
        End Get
    End Property

    <Fact>
    Public Sub Listed_org_number_bankgiro_and_plusgiro_each_add_one()
        Dim id As Integer
        Using conn As New SqlConnection(Dsn)
            conn.Open()
            Dim cmd As New SqlCommand("insert into supplier_fraud_list (str_supplier_name, str_organisation_number, str_bgiro, str_pgiro) " &
                                      "values (@name, @org, @bgiro, @pgiro); select scope_identity()", conn)
            cmd.Parameters.AddWithValue("@name", "Bluff AB")
            cmd.Parameters.AddWithValue("@org", "556677-8899 och 559911-2233")
            cmd.Parameters.AddWithValue("@bgiro", "5050-1055")
            cmd.Parameters.AddWithValue("@pgiro", "12 34 56-7")
            id = CInt(cmd.ExecuteScalar())
        End Using
        Try
            Dim service As New SupplierinvoiceService()
            Dim digitsOnly As New Regex("\D")

            Dim fraud = service.CalculateFraudScore(" 5599112233 50501055 1234567 ", Dsn, digitsOnly)
            Assert.Equal(3, fraud.Val)
            Assert.Equal({"str_ocrdata_numbers_fraud:  5599112233 50501055 1234567 ", "org_num: 5599112233", "bgiro: 50501055", "pgiro: 1234567"}, fraud.FraudLogList.ToArray())

            Assert.Equal(0, service.CalculateFraudScore(" 5560001111 50501066 7654321 ", Dsn, digitsOnly).Val)
        Finally
            Using conn As New SqlConnection(Dsn)
                conn.Open()
                Dim cmd As New SqlCommand("delete from supplier_fraud_list where id = @id", conn)
                cmd.Parameters.AddWithValue("@id", id)
                cmd.ExecuteNonQuery()
            End Using
        End Try
    End Sub

End Class
