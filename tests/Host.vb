' Starts the parts as the host example joins them, and helpers the tests share.
Imports SimulatedBench

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Module Host
    Public ReadOnly AppData As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "/DalviDor Int'l/VELVOVO2010"
    Public ReadOnly IniPath As String = AppData & "/ExtSpectrumSetup.ini"

    ''' <summary>A fresh stand-in host with the analyzer option "FMR2" registered and started (on the default INI unless keepIni).</summary>
    Function StartAnalyzer(ByVal instance As String, Optional ByVal analyzers As String = "18:E4440A", Optional ByVal keepIni As Boolean = False) As Object
        Environment.SetEnvironmentVariable("FMR_BENCH_GPIB", analyzers)
        Bench.Reload()
        IO.Directory.CreateDirectory(AppData)
        If Not keepIni Then IO.File.Copy(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Defaults.ini"), IniPath, True)
        Quasi97.Application.AnswerWithoutShowing = True
        Dim qst As New Quasi97.Application
        Dim opt As Object = qst.HOptionManager.AddOption("FMR2", "SpectrumAnalyzer.clsHOption").GetHandle()
        opt.Initialize3(instance, qst)
        Return opt
    End Function

    ''' <summary>Runs an action and hands each window it opens meanwhile (a dialog) to answer; returns how many.</summary>
    Function Answering(ByVal action As Action, ByVal answer As Action(Of Form)) As Integer
        Dim before = System.Windows.Forms.Application.OpenForms.Cast(Of Form).ToList()
        Dim n As Integer
        Dim t As New Timer With {.Interval = 200}
        AddHandler t.Tick, Sub()
                               For Each f In System.Windows.Forms.Application.OpenForms.Cast(Of Form).Except(before).ToArray()
                                   n += 1 : answer(f) : before.Add(f)
                               Next
                           End Sub
        t.Start()
        action()
        t.Stop()
        Return n
    End Function

    ''' <summary>The analyzer's reply to a query, through the plug-in's GPIB helpers.</summary>
    Function Ask(ByVal command As String) As String
        SpectrumAnalyzer.IBWrt(command)
        Return SpectrumAnalyzer.TrimMe(SpectrumAnalyzer.IBRead())
    End Function

    ''' <summary>What a user's leaving a text box raises: its LostFocus, or with how = "OnLeave" its Leave.</summary>
    Sub LeaveBox(ByVal box As Control, Optional ByVal how As String = "OnLostFocus")
        GetType(Control).GetMethod(how, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(box, {EventArgs.Empty})
    End Sub

    ''' <summary>
    ''' A user's slips on a test form: every number box (one with a Leave handler) left empty and
    ''' with text is reported and shows its kept value again; then the Result Definition button,
    ''' clicked twice with a native result switched off between, closes the editor for good and
    ''' registers the test's results without it.
    ''' </summary>
    Sub SlipsOnTheForm(ByVal form As Control, ByVal test As FMRApp.FMRSuiteTest)
        Dim all As Func(Of Control, IEnumerable(Of Control)) = Function(c) c.Controls.Cast(Of Control).SelectMany(Function(k) all(k).Append(k))
        Dim handled = Function(c As Control) c.Name <> "txtDiscrete" AndAlso form.GetType().GetMethod(c.Name & "_Leave", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance Or Reflection.BindingFlags.IgnoreCase) IsNot Nothing
        Dim boxes = all(form).OfType(Of TextBox).Where(handled).ToList()
        FMRApp.qst.Messages.Clear()
        For Each box In boxes
            Dim kept = box.Text
            For Each slip In {"", "abc"}
                box.Text = slip
                LeaveBox(box, "OnLeave")
                Assert.Equal(kept, box.Text)
            Next
        Next
        Assert.Equal(2 * boxes.Count, FMRApp.qst.Messages.Count)
        For Each plot In all(form).OfType(Of ComboBox).Where(handled)
            plot.Text = "abc"
            LeaveBox(plot, "OnLeave")
        Next
        Dim page = CType(form.Controls.Find("tbResults", True)(0), TabControl).TabPages(0)
        Dim define = CType(form.Controls.Find("cmdDefineResults", True)(0), FMRApp.CheckedButton)
        define.PerformClick()
        Dim editor = page.Controls(0)
        Dim native = test.ResultDefs.NativeResults(0)
        native.Enable = False
        define.PerformClick()
        Assert.True(editor.IsDisposed)
        Assert.Equal(1, page.Controls.Count)
        Assert.True(define.Checked)
        Assert.DoesNotContain(native.Name, test.colResultNames.Select(Function(n) n.ResultID))
    End Sub

    Public ReadOnly SetupDB As String = IO.Path.Combine(IO.Path.GetTempPath(), "fmrapp-tests.db")
    Public ReadOnly Tables As New Dictionary(Of String, String) From {{"FMRS", "FMRS"}, {"CDM", "CDM"}, {"FMRSweep", "FMRAngleSweep"},
        {"FMR Transfer", "FMRTransfer"}, {"RPL Stability", "RPLTStab"}, {"RPLT", "RPLT"}, {"RPLT2", "RPLT2"}, {"SFT", "SFT"}}

    ''' <summary>
    ''' The FMRApp module started as the host example starts it, on a new setup database made from
    ''' FMRApp.sql and a fresh stand-in host (FMRApp.qst) with the internal analyzer and the magnet;
    ''' with an analyzer instance string, the external analyzer "FMR2" is started first.
    ''' </summary>
    Function StartModule(Optional ByVal analyzer As String = Nothing, Optional ByVal analyzers As String = "18:E4440A") As FMRApp.Application
        Environment.SetEnvironmentVariable("FMR_BENCH_GPIB", analyzers)
        Bench.Reload()
        Quasi97.Application.AnswerWithoutShowing = True
        Dim host As New Quasi97.Application
        If analyzer IsNot Nothing Then StartAnalyzer(analyzer, analyzers) : host = SpectrumAnalyzer.QST
        host.HOptionManager.AddOption("FMR", "ISI2010Lib.clsHOption")
        host.HOptionManager.AddOption("FSB", "QPSSplitLib.clsHOption")
        IO.File.Delete(SetupDB)
        IO.File.Delete(SetupDB & ".stress")
        For Each statement In IO.File.ReadAllText(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "FMRApp.sql")).Split(";"c)
            If statement.Trim() <> "" Then Query(statement)
        Next
        Dim app As FMRApp.Application = Quasi97.HostOptionManager.CreateByProgID("FMRApp.Application")
        app.Initialize(host, SetupDB)
        Return app
    End Function

    ''' <summary>Adds the test TestID to setup 1 as the host example does.</summary>
    Function AddTest(ByVal app As FMRApp.Application, ByVal TestID As String) As Quasi97.clsQSTTestNET
        Dim icon As Drawing.Icon = Nothing
        Dim test = app.CreateTest(TestID, TestID, icon)
        test.Setup = 1
        test.SetDBase(SetupDB)
        test.RestoreParameters()
        FMRApp.qst.QuasiParameters.AddTest(TestID, New Quasi97.TestShell With {.ModuleID = "FMRApp.Application", .TestPtr = test})
        Return test
    End Function

    ''' <summary>The test's form in a shown window, as the host example opens it.</summary>
    Function OpenForm(ByVal app As FMRApp.Application, ByVal test As Quasi97.clsQSTTestNET) As Quasi97.ucGenericTestForm
        Dim form = app.CreateForm(test)
        Dim w As New Form
        w.Controls.Add(form)
        w.Show()
        System.Windows.Forms.Application.DoEvents()
        Return form
    End Function

    ''' <summary>Runs SQL on the setup database; returns the first column of the first row.</summary>
    Function Query(ByVal sql As String) As Object
        Using db As New Mono.Data.Sqlite.SqliteConnection("Data Source=" & SetupDB), cmd As New Mono.Data.Sqlite.SqliteCommand(sql, db)
            db.Open()
            Return cmd.ExecuteScalar()
        End Using
    End Function
End Module
