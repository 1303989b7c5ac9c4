' The host example: it does the host's part for the two plug-ins and no more. It makes the
' stand-in host, registers the hardware options and starts them, and offers their windows.
' SA_INSTANCE is the analyzer's instance string "address;model" (default "18;E4440A").
Module HostMain
    Public qst As New Quasi97.Application
    Public Analyzer As Object

    <STAThread>
    Sub Main()
        System.Windows.Forms.Application.EnableVisualStyles()
        Dim instance As String = Environment.GetEnvironmentVariable("SA_INSTANCE")
        If instance Is Nothing Then instance = "18;E4440A"
        Analyzer = qst.HOptionManager.AddOption("FMR2", "SpectrumAnalyzer.clsHOption").GetHandle()
        Analyzer.Initialize3(instance, qst)
        System.Windows.Forms.Application.Run(New HostForm)
        Analyzer.Dispose()
    End Sub
End Module

Public Class HostForm
    Inherits Form
    Private ReadOnly Devices As New ListBox With {.Dock = DockStyle.Fill}

    Public Sub New()
        Text = "Quasi97 host example"
        Size = New Drawing.Size(480, 320)
        Dim buttons As New FlowLayoutPanel With {.Dock = DockStyle.Top, .AutoSize = True}
        AddButton(buttons, "Analyzer user menu", Sub() Analyzer.ShowUserMenu())
        AddButton(buttons, "Analyzer diagnostics", Sub() Analyzer.ShowDiagnostics())
        AddButton(buttons, "Detect devices", AddressOf DetectDevices)
        Controls.Add(Devices)
        Controls.Add(buttons)
    End Sub

    Private Sub AddButton(panel As FlowLayoutPanel, caption As String, action As Action)
        Dim b As New Button With {.Text = caption, .AutoSize = True}
        AddHandler b.Click, Sub() action()
        panel.Controls.Add(b)
    End Sub

    Private Sub DetectDevices()
        Dim found() As String = Nothing
        Analyzer.DetectAllNew(found)
        Devices.Items.Clear()
        If found IsNot Nothing Then Devices.Items.AddRange(found.Skip(1).ToArray())
    End Sub
End Class
