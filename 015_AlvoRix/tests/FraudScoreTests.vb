Imports System.Text.RegularExpressions
Imports AlvoRix.SupplierInvoice

''' <summary>
''' The fraud score of an invoice's numbers against supplier_fraud_list, on the SQL Server stand-in
''' (stubs/SqlServer/standin.sh starts it; STANDIN_DSN overrides where it listens).
''' </summary>
Public Class FraudScoreTests

    <Fact>
    Public Sub Listed_org_number_bankgiro_and_plusgiro_each_add_one()
        ' The row holds two organisation numbers in one column, with dashes and spaces inside the
        ' giro numbers, so a match must cope with both.
        Dim id = CInt(Execute("insert into supplier_fraud_list (str_supplier_name, str_organisation_number, str_bgiro, str_pgiro) " &
                              "values (@p0, @p1, @p2, @p3); select scope_identity()", "Bluff AB", "556677-8899 och 559911-2233", "5050-1055", "12 34 56-7"))
        Try
            Dim service As New SupplierinvoiceService()
            ' \D matches every non-digit. The expected log shows the listed numbers stripped to
            ' digits, so 556677-8899 becomes 5566778899 and 12 34 56-7 becomes 1234567.
            Dim digitsOnly As New Regex("\D")

            ' The text contains the second listed organisation number, the bankgiro and the
            ' plusgiro. Each adds one, so the score is 1 + 1 + 1 = 3.
            Dim fraud = service.CalculateFraudScore(" 5599112233 50501055 1234567 ", Dsn, digitsOnly)
            Assert.Equal(3, fraud.Val)
            Assert.Equal({"str_ocrdata_numbers_fraud:  5599112233 50501055 1234567 ", "org_num: 5599112233", "bgiro: 50501055", "pgiro: 1234567"}, fraud.FraudLogList.ToArray())

            ' None of these three numbers is listed, so the score stays 0.
            Assert.Equal(0, service.CalculateFraudScore(" 5560001111 50501066 7654321 ", Dsn, digitsOnly).Val)
        Finally
            ' The row is deleted even when an assertion fails, so later runs do not match against
            ' it.
            Execute("delete from supplier_fraud_list where id = @p0", id)
        End Try
    End Sub

    <Fact>
    Public Sub FraudCheck_throws_when_the_reader_lacks_a_column()
        Dim id = CInt(Execute("insert into supplier_fraud_list (str_supplier_name, str_organisation_number) values (@p0, @p1); select scope_identity()", "Bluff AB", "556677-8899"))
        Try
            Using conn As New Data.SqlClient.SqlConnection(Dsn)
                conn.Open()
                ' The query selects only two of the columns that FraudCheck reads, so the call
                ' must fail. ThrowsAny accepts any exception type.
                Dim reader = New Data.SqlClient.SqlCommand("select str_organisation_number, str_bgiro from supplier_fraud_list", conn).ExecuteReader()
                Assert.ThrowsAny(Of Exception)(Function() New Actions.Analysis().FraudCheck(reader, New Regex("\D"), " 5566778899 "))
            End Using
        Finally
            Execute("delete from supplier_fraud_list where id = @p0", id)
        End Try
    End Sub

End Class
