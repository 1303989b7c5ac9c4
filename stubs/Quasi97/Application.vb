' Stand-in, not the real host: the "Quasi97" host object (qst) with the parameter, hardware,
' normalization, grading, options, status, stress-parameter and hardware-option objects the
' plug-ins reach through it. Bias, field and MR resistance go to the simulated bench
' (SimulatedBench.Bench). Only the members the plug-ins call, plus the registration methods a host
' program needs (QuasiParameters.AddTest, HOptionManager.AddOption).
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports SimulatedBench

Public Class Application
    Public ReadOnly Property QuasiParameters As New HostParameters
    Public ReadOnly Property Hardware As New HostHardware
    Public ReadOnly Property QSTHardware As HostHardware
        Get
            Return Hardware
        End Get
    End Property
    Public ReadOnly Property Normalization As New HostNormalization
    Public ReadOnly Property GradingParameters As New HostGrading
    Public ReadOnly Property OptionsParameters As New HostOptions
    Public ReadOnly Property QstStatus As New HostStatus
    Public ReadOnly Property HOptionManager As New HostOptionManager
    Public ReadOnly Property CustomStressParameters As New HostCustomStress
    Public ReadOnly Property GetMainModNew As New HostMainMod
    ''' <summary>The test the host regards as current (set by the host).</summary>
    Public Property CurTestParameters As clsQSTTestNET

    ''' <summary>Set only by tests: UserMsgBox then records the prompt and returns Answer without showing.</summary>
    Public Shared AnswerWithoutShowing As Boolean
    Public Shared Answer As MsgBoxResult = MsgBoxResult.Ok
    ''' <summary>Every prompt given to UserMsgBox, the last one in LastMessage.</summary>
    Public ReadOnly Messages As New List(Of String)
    Public LastMessage As String = ""

    ''' <summary>Shows a message box (Buttons is a MsgBoxStyle); returns the MsgBoxResult as Integer.</summary>
    Public Function UserMsgBox(ByVal Prompt As String, ByVal Buttons As Integer, ByVal Title As String, ByVal X As Integer) As Integer
        SyncLock Messages
            Messages.Add(Prompt)
            LastMessage = Prompt
        End SyncLock
        If AnswerWithoutShowing Then Return Answer
        Return MsgBox(Prompt, CType(Buttons, MsgBoxStyle), Title)
    End Function
End Class

Public Class HostParameters
    Private ReadOnly Tests As New Dictionary(Of String, TestShell)
    Public Property CurInfo As String = ""
    Public Property ProductionMode As Boolean
    ''' <summary>-1 means no head is ready for testing.</summary>
    Public Property CurrentHead As Short

    ''' <summary>Registers a test under its name (host side).</summary>
    Public Sub AddTest(ByVal TestName As String, ByVal Shell As TestShell)
        Tests(TestName) = Shell
    End Sub

    ''' <summary>The test registered under TestName (Nothing if none); SetupNum is not used.</summary>
    Public Function TestObj(ByVal TestName As String, ByVal SetupNum As Integer) As TestShell
        Dim s As TestShell = Nothing
        Tests.TryGetValue(TestName, s)
        Return s
    End Function

    ''' <summary>The tests whose results were logged, by TestID.</summary>
    Public ReadOnly Logged As New List(Of String)
    Public Sub LogResults(ByVal Test As clsQSTTestNET, Optional ByVal a As Integer = 1, Optional ByVal b As Integer = 1, Optional ByVal c As Integer = 1, Optional ByVal d As Boolean = True)
        Logged.Add(Test.TestID)
    End Sub
End Class

Public Class TestShell
    Private mTest As clsQSTTestNET
    Public Property ModuleID As String = ""
    Public Property NumberOfSetups As Short = 1
    Public Property TestPtr As clsQSTTestNET
        Get
            Return mTest
        End Get
        Set(value As clsQSTTestNET)
            mTest = value
            If value IsNot Nothing Then value.Shell = Me
        End Set
    End Property
End Class

''' <summary>Hardware and QSTHardware: read bias, field and MR resistance on the simulated bench.</summary>
Public Class HostHardware
    Private ReadOnly ResOffs As New Dictionary(Of Short, Single)
    Public Property DualChanMode As Boolean
    Public ReadOnly Property MRChannel As Short = 0
    Public ReadOnly Property FieldChannel As Short = 0
    Public ReadOnly Property FieldPolarity As Short = 0
    Public Property ReadBiasSettleTime_ms As Single

    ''' <summary>The bench's MR resistance plus the channel's offset (v1..v5 are left as given).</summary>
    Public Function HReadRes(ByVal Channel As Short, ByVal NumReads As Short, Optional ByRef v1 As Single = 0, Optional ByRef v2 As Single = 0, Optional ByRef v3 As Single = 0, Optional ByRef v4 As Single = 0, Optional ByRef v5 As Single = 0) As Single
        Return CSng(Bench.MRResistance) + GetResOffs(Channel)
    End Function
    Public Function GetReadBias(ByVal Channel As Short) As Single
        Return CSng(Bench.ReadBias)
    End Function
    Public Sub SetBias(ByVal Channel As Short, ByVal Value As Single)
        Bench.ReadBias = Value
    End Sub
    Public Function GetField(ByVal Channel As Short) As Single
        Return CSng(Bench.Field)
    End Function
    Public Sub SetField(ByVal Channel As Short, ByVal Value As Single)
        Bench.Field = Value
    End Sub
    Public Function GetResOffs(ByVal Channel As Short) As Single
        Dim v As Single
        ResOffs.TryGetValue(Channel, v)
        Return v
    End Function
    Public Sub SetResOffs(ByVal Channel As Short, ByVal Value As Single)
        ResOffs(Channel) = Value
    End Sub
End Class

''' <summary>Records the calls, as "Call TestID".</summary>
Public Class HostNormalization
    Public ReadOnly Calls As New List(Of String)
    Public Sub InitTest(ByVal TestID As String, Optional ByVal SetupNum As Short = -1)
        Calls.Add("InitTest " & TestID)
    End Sub
    Public Sub GetAdaptParam(ByVal TestID As String, ByVal SetupNum As Short, Optional ByVal s As String = "", Optional ByVal n As Integer = 0)
        Calls.Add("GetAdaptParam " & TestID)
    End Sub
    Public Sub AddResultforRecordNET(ByVal TestID As String, ByVal SetupNum As Short, ByVal s As String, ByVal Rslt As ResultNet)
        Calls.Add("AddResultforRecordNET " & TestID)
    End Sub
End Class

Public Class HostGrading
    ''' <summary>The tests graded, by TestID.</summary>
    Public ReadOnly Graded As New List(Of String)
    Public Sub GradeTestNet(ByVal Test As clsQSTTestNET, Optional ByVal n As Integer = 0)
        Graded.Add(Test.TestID)
    End Sub
End Class

Public Class HostOptions
    Public Property AutoClearResults As Boolean
    ''' <summary>One flag per statistics column (Results columns 1-7): True hides it.</summary>
    Public Property HiddenStats As Boolean() = New Boolean(6) {}
    Public Function ExportStatsFromOptions() As Boolean()
        Return CType(HiddenStats.Clone(), Boolean())
    End Function
End Class

Public Class HostStatus
    Private ReadOnly Dual As New Dictionary(Of clsQSTTestNET, Single)
    Public Property Message As String = ""
    Public Property Progress As Single
    Public Property ProgressDual(ByVal Test As clsQSTTestNET) As Single
        Get
            Dim v As Single
            Dual.TryGetValue(Test, v)
            Return v
        End Get
        Set(value As Single)
            Dual(Test) = value
        End Set
    End Property
End Class

Public Class HostMainMod
    Private mRoot As Form
    ''' <summary>The host's main window (set by the host; else the first open form, else a hidden one).</summary>
    Public Property RootForm As Form
        Get
            If mRoot Is Nothing AndAlso System.Windows.Forms.Application.OpenForms.Count > 0 Then Return System.Windows.Forms.Application.OpenForms(0)
            If mRoot Is Nothing Then mRoot = New Form
            Return mRoot
        End Get
        Set(value As Form)
            mRoot = value
        End Set
    End Property
End Class

''' <summary>Custom stress parameters registered by plug-ins as "Owner.Name", each with a current value.</summary>
Public Class HostCustomStress
    Private ReadOnly Names As New List(Of String)
    Private ReadOnly Values As New Dictionary(Of String, String)

    Public Sub RegisterStressParameter(ByVal Owner As String, ByVal ParamName As String, ByVal Choices As String(), ByVal b1 As Boolean, ByVal b2 As Boolean)
        Dim n = Owner & "." & ParamName
        If Not Names.Contains(n) Then Names.Add(n) : Values(n) = ""
    End Sub
    ''' <summary>The last index (loops run 0 To CountStress()).</summary>
    Public Function CountStress() As Short
        Return CShort(Names.Count - 1)
    End Function
    Public Function IsExternal(ByVal Index As Short) As Boolean
        Return Index >= 0 AndAlso Index < Names.Count
    End Function
    Public Function IsEnabled(ByVal Index As Short) As Boolean
        Return Index >= 0 AndAlso Index < Names.Count
    End Function
    Public Function GetName(ByVal Index As Short) As String
        Return Names(Index)
    End Function
    Public Sub StoreCustomStressParameters(ByVal Layer As clsParamLayer)
        Layer.Values = New Dictionary(Of String, String)(Values)
    End Sub
    Public Sub RestoreCustomStressParameters(ByVal Layer As clsParamLayer)
        If Layer.Values IsNot Nothing Then
            For Each kv In Layer.Values
                Values(kv.Key) = kv.Value
            Next
        End If
    End Sub
    ''' <summary>Command "()Name@value" sets the parameter Name to value.</summary>
    Public Sub RunExternalCustomStress(ByVal Layer As clsParamLayer, ByVal s As String, ByVal Command As String)
        Dim c = If(Command.StartsWith("()"), Command.Substring(2), Command)
        Dim at = c.LastIndexOf("@"c)
        If at < 0 Then Return
        Values(c.Substring(0, at)) = c.Substring(at + 1)
    End Sub
End Class

Public Class clsParamLayer
    Friend Values As Dictionary(Of String, String)
End Class

''' <summary>A hardware option: the plug-in object registered under a function name.</summary>
Public Class clsHardwareOption
    Private ReadOnly mHandle As Object
    Public ReadOnly Property ClassName As String
    Friend Sub New(ByVal ProgID As String, ByVal Handle As Object)
        ClassName = ProgID
        mHandle = Handle
    End Sub
    Public Function GetHandle() As Object
        Return mHandle
    End Function
End Class

Public Class HostOptionManager
    Private ReadOnly Options As New Dictionary(Of String, clsHardwareOption)(StringComparer.OrdinalIgnoreCase)

    ''' <summary>Creates the object of the ProgID and registers it under FunctionName (host side).</summary>
    Public Function AddOption(ByVal FunctionName As String, ByVal ProgID As String) As clsHardwareOption
        Return AddOption(FunctionName, ProgID, CreateByProgID(ProgID))
    End Function

    ''' <summary>Creates the object of a ProgID (host side: options and test modules).</summary>
    Public Shared Function CreateByProgID(ByVal ProgID As String) As Object
        Dim t = FindType(ProgID)
        If t Is Nothing Then Throw New TypeLoadException("No class for ProgID " & ProgID)
        Return Activator.CreateInstance(t)
    End Function

    ''' <summary>Registers an already made object under FunctionName (host side).</summary>
    Public Function AddOption(ByVal FunctionName As String, ByVal ProgID As String, ByVal Handle As Object) As clsHardwareOption
        Dim o As New clsHardwareOption(ProgID, Handle)
        Options(FunctionName) = o
        Return o
    End Function

    Public Function GetPointerByFunction(ByVal FunctionName As String) As clsHardwareOption
        Dim o As clsHardwareOption = Nothing
        Options.TryGetValue(FunctionName, o)
        Return o
    End Function

    ' No COM here: a public class whose full name or ProgId attribute is the ProgID, in the loaded
    ' assemblies or else in "<first part>.dll" beside the program.
    Private Shared Function FindType(ByVal ProgID As String) As Type
        For Each asm In AppDomain.CurrentDomain.GetAssemblies()
            Dim t = MatchIn(asm, ProgID)
            If t IsNot Nothing Then Return t
        Next
        Dim file = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, ProgID.Split("."c)(0) & ".dll")
        If IO.File.Exists(file) Then Return MatchIn(Assembly.LoadFrom(file), ProgID)
        Return Nothing
    End Function

    Private Shared Function MatchIn(ByVal asm As Assembly, ByVal ProgID As String) As Type
        Dim byName = asm.GetType(ProgID, False)
        If byName IsNot Nothing AndAlso byName.IsPublic Then Return byName
        If asm.GlobalAssemblyCache OrElse asm.IsDynamic Then Return Nothing
        Dim types As Type()
        Try
            types = asm.GetTypes()
        Catch ex As ReflectionTypeLoadException
            types = ex.Types
        End Try
        For Each t In types
            If t Is Nothing OrElse Not t.IsPublic Then Continue For
            Dim a = CType(Attribute.GetCustomAttribute(t, GetType(ProgIdAttribute), False), ProgIdAttribute)
            If a IsNot Nothing AndAlso a.Value = ProgID Then Return t
        Next
        Return Nothing
    End Function
End Class
