' The FMRApp module's start-up jobs: start, add tests to a setup, edit parameters on the forms,
' remove and check records, open the FMR settings; and the licence and range rules they rest on.
Imports FMRApp

''' <summary>
''' Each test calls StartModule, which rebuilds the setup database and a new host, so tests do not
''' depend on one another's database rows. Host's assembly attribute turns off parallel runs,
''' because the tests share globals such as qst, LicenseProblemAbort and the licence form.
''' </summary>
Public Class FMRAppStartTests

    <Fact>
    Public Sub StartListsTheTestsAndTheLicenceCheckRefusesARun()
        ' CreateTest hands the icon back through its ByRef argument, so each ID must yield both a
        ' test object and an icon. Start-up alone leaves LicenseProblemAbort set and the licence
        ' form shown, and RunTest then leaves the hardware message last in qst's messages.
        Dim app = StartModule()
        For Each id In Tables.Keys
            Dim icon As Drawing.Icon = Nothing
            Assert.NotNull(app.CreateTest(id, id, icon))
            Assert.NotNull(icon)
        Next
        Assert.True(LicenseProblemAbort)
        Assert.True(frLicense.Visible)
        AddTest(app, "FMRS").RunTest()
        Assert.Equal("Can Not Run Test, because hardware is not present", qst.LastMessage)
    End Sub

    <Theory>
    <InlineData("FMRS")>
    <InlineData("CDM")>
    <InlineData("FMRSweep")>
    <InlineData("FMR Transfer")>
    <InlineData("RPL Stability")>
    <InlineData("RPLT")>
    <InlineData("RPLT2")>
    <InlineData("SFT")>
    Public Sub AddingATestMakesItsRowAndAFormEditsItsParameters(ByVal id As String)
        Dim app = StartModule()
        Dim test = AddTest(app, id)
        ' Tables maps a test ID to its table, for example "FMRSweep" to FMRAngleSweep. After
        ' AddTest, setup 1's row must already exist with Averages 16.
        Assert.Equal(16L, Query("SELECT Averages FROM " & Tables(id) & " WHERE Setup=1"))
        Assert.NotEmpty(test.colResultNames)
        Dim form = OpenForm(app, test)
        Dim box As TextBox = form.Controls.Find("txtAverages", True)(0)
        Assert.Equal("16", box.Text)
        box.Text = "8"
        ' Leave is the event that commits the box, so after the form closes the row reads 8 and a
        ' reopened form shows "8". No message may be raised for a valid entry.
        LeaveBox(box, "OnLeave")
        form.FindForm().Close()
        Assert.Equal(8L, Query("SELECT Averages FROM " & Tables(id) & " WHERE Setup=1"))
        Assert.Empty(qst.Messages)
        form = OpenForm(app, test)
        Assert.Equal("8", form.Controls.Find("txtAverages", True)(0).Text)
    End Sub

    <Fact>
    Public Sub AValueOutOfRangeGetsTheRangeMessageAndKeepsTheOldValue()
        Dim app = StartModule()
        Dim test As FMRSTest = AddTest(app, "FMRS")
        ' FreqTo 25 is refused with the range message and 18 is kept. With ExternalSpectrumCapable
        ' set, FreqFrom accepts 0.1, and the value stays after the flag is cleared.
        test.FreqTo = 25
        Assert.Contains("out of range", qst.LastMessage)
        Assert.Equal(18.0F, test.FreqTo)
        ExternalSpectrumCapable = True
        test.FreqFrom = 0.1F
        ExternalSpectrumCapable = False
        Assert.Equal(0.1F, test.FreqFrom)
    End Sub

    <Fact>
    Public Sub RemoveRecordDeletesTheRowAndCheckRecordsFindsItMissing()
        Dim app = StartModule()
        Dim test = AddTest(app, "SFT")
        ' Once the row is removed, the SFT table is empty and CheckRecords must return setup 1, as
        ' a Short, for the missing row.
        test.RemoveRecord()
        Assert.Equal(0L, Query("SELECT COUNT(*) FROM SFT"))
        Assert.Equal({1S}, test.CheckRecords(SetupDB))
    End Sub

    <Fact>
    Public Sub SettingsOpenTheFMRSettingsDialog()
        Dim app = StartModule()
        ' ShowSettings opens the global gSettingsMenu, and the test closes it so the form is not
        ' left open.
        app.ShowSettings()
        Assert.True(gSettingsMenu.Visible)
        gSettingsMenu.Close()
    End Sub

    <Fact>
    Public Sub ALicenceLineWhoseCodeDoesNotMatchIsRefused()
        StartModule()
        Dim lic = AppDataPath & "/FMRApp.LIC"
        ' A licence line whose code does not match makes GetListOfValidSN return False and put the
        ' invalid-licence text on LicErrPnl. The Finally deletes the file so later tests never
        ' read it.
        IO.File.WriteAllText(lic, "00-0000-000 QST0000" & vbCrLf)
        Try
            Assert.False(GetListOfValidSN("FMRApp", "FMR2010"))
            Assert.StartsWith("Invalid License Number for FMRApp", frLicense.LicErrPnl.Text)
            Assert.False(VerifySN("QST0000", True))
        Finally
            IO.File.Delete(lic)
        End Try
    End Sub
End Class
