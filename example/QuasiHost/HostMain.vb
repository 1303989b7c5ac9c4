' The host example: it does the host's part for the two plug-ins and no more. It makes the
' stand-in host, creates the setup database from FMRApp.sql when it is missing, registers the
' hardware options and starts them, starts the FMRApp module, lists its tests, opens a test's
' form and runs the test, and opens the module's and the analyzer's windows.
' SA_INSTANCE is the analyzer's instance string "address;model" (default "18;E4440A").
Imports Mono.Data.Sqlite

Module HostMain
    Public qst As New Quasi97.Application
    Public Analyzer As Object
    Public FMR As Object
    Public ReadOnly DataPath As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "/Sample Instruments Co/Quasi97"
    Public ReadOnly SetupDB As String = DataPath & "/Setup.db"
    Public ReadOnly TestIDs As String() = {"FMRS", "CDM", "FMRSweep", "FMR Transfer", "RPL Stability", "RPLT", "RPLT2", "SFT"}

    <STAThread>
    Sub Main()
        System.Windows.Forms.Application.EnableVisualStyles()
        If Not IO.File.Exists(SetupDB) Then CreateSetupDB()
        Dim instance As String = Environment.GetEnvironmentVariable("SA_INSTANCE")
        If instance Is Nothing Then instance = "18;E4440A"
        qst.HOptionManager.AddOption("FMR", "ISI2010Lib.clsHOption")
        qst.HOptionManager.AddOption("FSB", "QPSSplitLib.clsHOption")
        Analyzer = qst.HOptionManager.AddOption("FMR2", "SpectrumAnalyzer.clsHOption").GetHandle()
        Analyzer.Initialize3(instance, qst)
        Dim main As New HostForm
        qst.GetMainModNew.RootForm = main
        FMR = Quasi97.HostOptionManager.CreateByProgID("FMRApp.Application")
        FMR.Initialize(qst, SetupDB)
        main.ListTests()
        System.Windows.Forms.Application.Run(main)
        Analyzer.Dispose()
    End Sub

    Private Sub CreateSetupDB()
        IO.Directory.CreateDirectory(DataPath)
        Using db As New SqliteConnection("Data Source=" & SetupDB)
            db.Open()
            For Each statement In IO.File.ReadAllText(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "FMRApp.sql")).Split(";"c)
                If statement.Trim() = "" Then Continue For
                Using cmd As New SqliteCommand(statement, db)
                    cmd.ExecuteNonQuery()
                End Using
            Next
        End Using
    End Sub

    ''' <summary>Adds the test TestID to setup 1 as the host does.</summary>
    Public Function AddTest(ByVal TestID As String, ByRef icon As Drawing.Icon) As Quasi97.clsQSTTestNET
        Dim test As Quasi97.clsQSTTestNET = FMR.CreateTest(TestID, TestID, icon)
        test.Setup = 1
        test.SetDBase(SetupDB)
        test.RestoreParameters()
        qst.QuasiParameters.AddTest(TestID, New Quasi97.TestShell With {.ModuleID = "FMRApp.Application", .TestPtr = test})
        Return test
    End Function
End Module

Public Class HostForm
    Inherits Form
    Private ReadOnly Tests As New ListView With {.Dock = DockStyle.Fill, .MultiSelect = False, .LargeImageList = New ImageList With {.ImageSize = New Drawing.Size(32, 32)}}
    Private ReadOnly Devices As New ListBox With {.Dock = DockStyle.Bottom, .Height = 60}

    Public Sub New()
        Text = "Quasi97 host example"
        Size = New Drawing.Size(640, 420)
        Dim buttons As New FlowLayoutPanel With {.Dock = DockStyle.Top, .AutoSize = True}
        AddButton(buttons, "Open test", AddressOf OpenTest)
        AddButton(buttons, "FMR settings", Sub() FMR.ShowSettings())
        AddButton(buttons, "Analyzer user menu", Sub() Analyzer.ShowUserMenu())
        AddButton(buttons, "Analyzer diagnostics", Sub() Analyzer.ShowDiagnostics())
        AddButton(buttons, "Detect devices", AddressOf DetectDevices)
        AddHandler Tests.ItemActivate, Sub() OpenTest()
        Controls.Add(Tests)
        Controls.Add(Devices)
        Controls.Add(buttons)
    End Sub

    ''' <summary>Puts the module's tests into setup 1 and lists them with their icons.</summary>
    Public Sub ListTests()
        For Each id In TestIDs
            Dim icon As Drawing.Icon = Nothing
            Dim item = Tests.Items.Add(id, id, Tests.Items.Count)
            item.Tag = AddTest(id, icon)
            Tests.LargeImageList.Images.Add(icon)
        Next
    End Sub

    Private Sub AddButton(panel As FlowLayoutPanel, caption As String, action As Action)
        Dim b As New Button With {.Text = caption, .AutoSize = True}
        AddHandler b.Click, Sub() action()
        panel.Controls.Add(b)
    End Sub

    ''' <summary>Opens the selected test's form in a window with a Run button.</summary>
    Private Sub OpenTest()
        If Tests.SelectedItems.Count = 0 Then Return
        Dim test As Quasi97.clsQSTTestNET = Tests.SelectedItems(0).Tag
        Dim form As Control = FMR.CreateForm(test)
        Dim w As New Form With {.Text = test.TestID, .Size = New Drawing.Size(1000, 700)}
        Dim run As New Button With {.Text = "Run", .Dock = DockStyle.Top}
        AddHandler run.Click, Sub() test.RunTest()
        form.Dock = DockStyle.Fill
        w.Controls.Add(form)
        w.Controls.Add(run)
        AddHandler w.FormClosed, Sub() form.Dispose()
        w.Show()
    End Sub

    Private Sub DetectDevices()
        Dim found() As String = Nothing
        Analyzer.DetectAllNew(found)
        Devices.Items.Clear()
        If found IsNot Nothing Then Devices.Items.AddRange(found.Skip(1).ToArray())
    End Sub
End Class
