' Job 194 (general file export of work orders) through the dispatcher.
Partial Public Class DispatcherTests

    <Fact>
    Public Sub GeneralExportWritesAFilePerWorkOrder()
        Dim folder = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())).FullName
        Try
            Dim group = New Random().Next(100000, 900000)
            Dim company = CInt(Execute("insert into company (str_name) values ('Export test'); select scope_identity()"))
            ' time_start_short renders the start time as two-digit year, month and day, so the
            ' value given here becomes 260305.
            Dim workorder = CInt(Execute("insert into workorderview (int_company, int_status, time_start, int_hassplitreference) values (@p0, 1, @p1, 0); select scope_identity()", company, New Date(2026, 3, 5, 14, 7, 0)))
            ' Parameters: the folder, then a file name template whose %%int_workorder%% becomes
            ' the work order id, empty ones, and last the content template.
            Dim configId = InsertConfigRow(company, group, MelroroCommon.externalSyncExportGeneralFileWorkorder, Nothing, folder, "wo-%%int_workorder%%.txt", "", "", "", "", "%%time_start_short%%")
            RunDispatcherUntilCompleted(group, configId, 30)
            Assert.Equal("260305", File.ReadAllText(Path.Combine(folder, $"wo-{workorder}.txt")))
            ' After the run, the config's str_synckey holds the exported work order's id.
            Assert.Equal(CStr(workorder), Execute("select str_synckey from external_sync_config where id = @p0", configId))
        Finally
            ' Removes the folder whether or not the asserts passed.
            Directory.Delete(folder, True)
        End Try
    End Sub

End Class
