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

    ''' <summary>Runs an action and closes each message box it shows; returns how many there were.</summary>
    Function DismissingBoxes(ByVal action As Action) As Integer
        Dim n As Integer
        Dim t As New Timer With {.Interval = 200}
        AddHandler t.Tick, Sub()
                               For Each f In System.Windows.Forms.Application.OpenForms.Cast(Of Form).ToArray()
                                   If f.GetType().Name.Contains("MessageBox") Then n += 1 : f.Close()
                               Next
                           End Sub
        t.Start()
        action()
        t.Stop()
        Return n
    End Function

    ''' <summary>What a user's leaving a text box does (its LostFocus handler).</summary>
    Sub LeaveBox(ByVal box As Control)
        GetType(Control).GetMethod("OnLostFocus", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(box, {EventArgs.Empty})
    End Sub
End Module
