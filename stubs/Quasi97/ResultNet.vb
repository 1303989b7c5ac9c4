' Stand-in, not the real host: the result set of one test run (ResultNet) and the small host types a
' test uses with it: ResultName, clsTestParam, clsStress, CStopWatchMM.
Imports System.Data
Imports System.Windows.Forms

Public Class ResultNet
    Private Shared ReadOnly StatNames As String() = {"Mean", "StdDev", "Min", "Max", "Range", "Median", "Count"}

    ''' <summary>Col 0 the result name (primary key), cols 1-7 the statistics, from col 8 one value column per cycle.</summary>
    Public Property Results As New DataTable("Results")
    ''' <summary>The raw data: col 0 the frequency, the curves after it.</summary>
    Public Property Data As New DataTable("Data")

    Friend TimeStamp As Date = Now
    Friend TestTime As Double
    Friend Info As String = ""
    Friend TestName As String = ""
    Friend ReadOnly Parameters As New List(Of String)

    Public Sub New()
        Dim key = Results.Columns.Add("Result", GetType(String))
        Results.PrimaryKey = {key}
        For Each s In StatNames
            Results.Columns.Add(s, GetType(Double))
        Next
        Results.Columns.Add("C1", GetType(Single))
        Data.Columns.Add("Freq (GHz)", GetType(Double))
    End Sub

    ''' <summary>Writes Value into column 7 + Cycle of the row Name (made if new); returns the row index, -1 on failure.</summary>
    Public Function AddResult(ByVal Name As String, ByVal Value As String, ByVal Cycle As Integer, Optional ByVal Flag As Boolean = False) As Integer
        Return Store(Name, Value, Cycle)
    End Function
    Public Function AddResult(ByVal Name As String, ByVal Value As Double, ByVal Cycle As Integer, Optional ByVal Flag As Boolean = False) As Integer
        Return Store(Name, Value, Cycle)
    End Function

    Private Function Store(ByVal Name As String, ByVal Value As Object, ByVal Cycle As Integer) As Integer
        If Cycle < 1 Then Return -1
        Dim row = Results.Rows.Find(Name)
        If row Is Nothing Then row = Results.Rows.Add(Name)
        While Results.Columns.Count <= 7 + Cycle
            Dim n = "C" & (Results.Columns.Count - 7)
            Results.Columns.Add(If(Results.Columns.Contains(n), Nothing, n), GetType(Single))
        End While
        Try
            row(7 + Cycle) = Value
        Catch ex As Exception
            row(7 + Cycle) = DBNull.Value
            Return -1
        End Try
        Return Results.Rows.IndexOf(row)
    End Function

    ''' <summary>Fills the statistics columns of every row from its numeric value columns.</summary>
    Public Sub CalcStats(ByVal Label As String, Optional ByVal n As Integer = 1)
        For Each row As DataRow In Results.Rows
            Dim v As New List(Of Double)
            For c = 8 To Results.Columns.Count - 1
                If Not IsDBNull(row(c)) AndAlso IsNumeric(row(c)) Then v.Add(CDbl(row(c)))
            Next
            For c = 1 To 7
                row(c) = DBNull.Value
            Next
            If v.Count = 0 Then Continue For
            v.Sort()
            Dim mean = v.Average()
            Dim sd = If(v.Count > 1, Math.Sqrt(v.Sum(Function(x) (x - mean) ^ 2) / (v.Count - 1)), 0)
            Dim med = If(v.Count Mod 2 = 1, v(v.Count \ 2), (v(v.Count \ 2 - 1) + v(v.Count \ 2)) / 2)
            row(1) = mean : row(2) = sd : row(3) = v(0) : row(4) = v(v.Count - 1)
            row(5) = v(v.Count - 1) - v(0) : row(6) = med : row(7) = v.Count
        Next
    End Sub

    Public Sub AddInfo(ByVal Test As clsQSTTestNET, ByVal TestTime As Double, ByVal Info As String)
        Me.TestName = Test.TestID & "." & Test.UserName
        Me.TestTime = TestTime
        Me.Info = Info
        TimeStamp = Now
    End Sub

    ''' <summary>Records each parameter's present value (read from its owner's property).</summary>
    Public Sub AddParameters(ByVal Params As List(Of clsTestParam))
        For Each p In Params
            Dim v As Object
            Try
                v = CallByName(p.Owner, p.PropertyName, CallType.Get)
            Catch ex As Exception
                v = "?"
            End Try
            Parameters.Add(p.DisplayName & " = " & Convert.ToString(v))
        Next
    End Sub

    Public Sub AddStressParameters(ByVal Stress As clsStress, ByVal Name As String)
        Parameters.Add(Name & ": stress " & Stress.ID)
    End Sub
End Class

Public Class ResultName
    Public Property ResultID As String
    Public Sub New(ByVal Name As String)
        ResultID = Name
    End Sub
End Class

''' <summary>A test parameter: its label and the test property (PropertyName on Owner) holding it.</summary>
Public Class clsTestParam
    Friend ReadOnly DisplayName As String, PropertyName As String, Owner As Object, ParamType As Type
    Public Sub New(ByVal DisplayName As String, ByVal PropertyName As String, ByVal Owner As Object, ByVal ParamType As Type, Optional ByVal b1 As Boolean = False, Optional ByVal b2 As Boolean = False, Optional ByVal o1 As Object = Nothing, Optional ByVal o2 As Object = Nothing)
        Me.DisplayName = DisplayName
        Me.PropertyName = PropertyName
        Me.Owner = Owner
        Me.ParamType = ParamType
    End Sub
End Class

''' <summary>A stress sequence (e.g. preconditioning). The stand-in host has no stress items, so there is nothing to run.</summary>
''' <summary>
''' A test's stress settings: one switch, "stress items enabled", edited in ShowForm and kept per
''' test and setup in a file beside the setup database. RunStress records the modes it is run with.
''' </summary>
Public Class clsStress
    Public Property ID As String = ""
    Public Property OwnerSetupNumber As Short
    Public Property OwnerTestID As String = ""
    Public Property Enabled As Boolean
    Public ReadOnly Runs As New List(Of Short)
    Private StoreFile As String = ""

    Public Function HasEnabledStressItems() As Boolean
        Return Enabled
    End Function
    Public Sub RunStress(ByVal Mode As Short)
        Runs.Add(Mode)
    End Sub
    Public Sub SetDBase(ByRef NewDBase As String, Optional ByRef voidParam As Object = Nothing)
        StoreFile = NewDBase & ".stress"
    End Sub
    Private Function Stored() As List(Of String)
        Return If(IO.File.Exists(StoreFile), IO.File.ReadAllLines(StoreFile).ToList(), New List(Of String))
    End Function
    Public Sub RestoreParameters(ByVal TestID As String, ByVal SetupNum As Short)
        Enabled = Stored().Contains(TestID & ":" & SetupNum)
    End Sub
    Public Sub StoreParametersNew(ByVal TestID As String, ByVal SetupNum As Short)
        Dim keys = Stored()
        keys.Remove(TestID & ":" & SetupNum)
        If Enabled Then keys.Add(TestID & ":" & SetupNum)
        If StoreFile <> ".stress" Then IO.File.WriteAllLines(StoreFile, keys)
    End Sub
    Public Sub DeleteStressFromDB()
        Enabled = False
        StoreParametersNew(OwnerTestID, OwnerSetupNumber)
    End Sub
    ''' <summary>The host's stress settings window (modal).</summary>
    Public Sub ShowForm()
        Using f As New Form With {.Text = ID, .Size = New Drawing.Size(260, 110), .StartPosition = FormStartPosition.CenterScreen}
            Dim chk As New CheckBox With {.Text = "Stress items enabled", .Checked = Enabled, .Dock = DockStyle.Top}
            Dim ok As New Button With {.Text = "OK", .Dock = DockStyle.Bottom, .DialogResult = DialogResult.OK}
            f.Controls.AddRange({chk, ok})
            f.AcceptButton = ok
            If f.ShowDialog() = DialogResult.OK Then Enabled = chk.Checked
        End Using
    End Sub
End Class

''' <summary>A stopwatch running from construction or the last Reset.</summary>
Public Class CStopWatchMM
    Private ReadOnly sw As Stopwatch = Stopwatch.StartNew()
    Public Sub Reset()
        sw.Restart()
    End Sub
    Public ReadOnly Property ElapsedTimems As Double
        Get
            Return sw.Elapsed.TotalMilliseconds
        End Get
    End Property
End Class
