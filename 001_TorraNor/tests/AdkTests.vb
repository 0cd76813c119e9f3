Imports AdkNetWrapper

' The Visma Administration helpers that the Visma export writes and reads records with, on the
' AdkNetWrapper stand-in.
Public Class AdkTests

    ''' <summary>
    ''' The tests use the Swedish culture, so "12,5" below is parsed with a decimal comma.
    ''' </summary>
    Public Sub New()
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("sv-SE")
    End Sub

    <Fact>
    Public Sub TextFieldsAreWrittenAndReadAsSqlLiterals()
        Dim pData = Api.AdkCreateData(0)
        ' setAdkField returns the field as a line "ADKFLD_<record>_<field>=value". getAdkValue
        ' returns a quoted SQL literal with the apostrophe doubled; with both flags False it keeps
        ' the doubling but drops the quotes.
        Assert.Equal("ADKFLD_0_3=O'Brien" & vbNewLine, MelroroVisma.setAdkField(pData, 0, 3, "O'Brien"))
        Assert.Equal("'O''Brien'", MelroroVisma.getAdkValue(pData, "3"))
        Assert.Equal("O''Brien", MelroroVisma.getAdkValue(pData, "3", False, False))
        ' vbNullChar means no change: nothing is written, and the earlier value stays.
        Assert.Equal("", MelroroVisma.setAdkField(pData, 0, 3, vbNullChar))
        Assert.Equal("'O''Brien'", MelroroVisma.getAdkValue(pData, "3"))
    End Sub

    <Fact>
    Public Sub NumbersAndDatesFollowTheFieldType()
        Dim pData = Api.AdkCreateData(0)
        Api.AdkSetDouble(pData, 5, 0)
        Api.AdkSetDate(pData, 7, 20200101)
        MelroroVisma.setAdkField(pData, 0, 5, "12,5")
        MelroroVisma.setAdkField(pData, 0, 7, "2026-03-01")
        ' The field's type, set first through AdkSetDouble or AdkSetDate, decides the form: a
        ' number with a decimal point, a quoted date, or null for an empty date.
        Assert.Equal("12.5", MelroroVisma.getAdkValue(pData, "5"))
        Assert.Equal("'2026-03-01'", MelroroVisma.getAdkValue(pData, "7"))
        MelroroVisma.setAdkField(pData, 0, 7, "")
        Assert.Equal("null", MelroroVisma.getAdkValue(pData, "7"))
    End Sub

    <Fact>
    Public Sub OpenVismaPathOpensOneCompanyAtATime()
        Dim first = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())).FullName
        Dim second = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())).FullName
        Try
            Assert.True(MelroroVisma.openVismaPath("adk", first, "", ""))
            Assert.True(MelroroVisma.openVismaPath("adk", second, "", ""))
            ' Opening a second company replaces the open path. A failed open throws an "ADK: Fel
            ' #" message and clears it.
            Assert.Equal(second, MelroroCommon.open_visma_path)
            Dim ex = Assert.Throws(Of Exception)(Function() MelroroVisma.openVismaPath("adk", first & "-missing", "", ""))
            Assert.StartsWith("ADK: Fel #", ex.Message)
            Assert.Equal("", MelroroCommon.open_visma_path)
        Finally
            Directory.Delete(first)
            Directory.Delete(second)
            ' Resets the shared open path so that other tests start with no company open.
            MelroroCommon.open_visma_path = ""
        End Try
    End Sub

End Class
