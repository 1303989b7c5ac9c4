' Stand-in, not the real NationalInstruments.NI4882: the GPIB board and device members the
' SpectrumAnalyzer plug-in calls (ref/spectrum-analyzer.md §2.5). There is no bus: each device talks
' to the simulated analyzer at its address (SimulatedAnalyzer.vb, from SimulatedBench.Bench.Analyzers).
Imports System.Linq
Imports SimulatedBench

Public Enum GpibError
    Edvr = 0 : Ecic = 1 : Enol = 2 : Eadr = 3 : Earg = 4 : Esac = 5 : Eabo = 6 : Eneb = 7
    Eoip = 10 : Ecap = 11 : Efso = 12 : Ebus = 14 : Estb = 15 : Esrq = 16 : Etab = 20
End Enum

''' <summary>ibsta bits.</summary>
<Flags> Public Enum GpibStatusFlags As Integer
    Dcas = &H1 : Dtas = &H2 : Lacs = &H4 : Tacs = &H8 : Atn = &H10 : Cic = &H20 : Rem = &H40 : Lok = &H80
    Cmpl = &H100 : Rqs = &H800 : Srqi = &H1000 : [End] = &H2000 : Timo = &H4000 : Err = &H8000
End Enum

Public Enum TimeoutValue
    T30s = 14
End Enum

Public Delegate Sub NotifyCallback(sender As Object, notifyData As NotifyData)

Public Class NotifyData
    Private ReadOnly _error As GpibError
    Friend Sub New(e As GpibError)
        _error = e
    End Sub
    Public ReadOnly Property [Error] As GpibError
        Get
            Return _error
        End Get
    End Property
End Class

Public Class GpibException
    Inherits Exception
    Private ReadOnly _code As GpibError
    Friend Sub New(code As GpibError)
        MyBase.New("GPIB error " & code.ToString().ToUpperInvariant() & If(code = GpibError.Eabo, " (timeout)", If(code = GpibError.Enol, " (no listener)", "")))
        _code = code
    End Sub
    Public ReadOnly Property ErrorCode As GpibError
        Get
            Return _code
        End Get
    End Property
End Class

Public Class Address
    Private ReadOnly _pad As Byte
    Public Sub New(primaryAddress As Byte)
        _pad = primaryAddress
    End Sub
    Public ReadOnly Property PrimaryAddress As Byte
        Get
            Return _pad
        End Get
    End Property
End Class

Public Class AddressCollection
    Friend ReadOnly Items As New List(Of Address)
    Public ReadOnly Property Count As Integer
        Get
            Return Items.Count
        End Get
    End Property
    Default Public ReadOnly Property Item(index As Integer) As Address
        Get
            Return Items(index)
        End Get
    End Property
End Class

Public Class Board
    Private _status As GpibStatusFlags

    Public Sub New(boardNumber As Integer)
    End Sub

    Public ReadOnly Property LastStatus As GpibStatusFlags
        Get
            Return _status
        End Get
    End Property

    Public Sub SendInterfaceClear()
        _status = GpibStatusFlags.Cmpl
    End Sub

    Public Sub Reset()
        _status = GpibStatusFlags.Cmpl
    End Sub

    Public Function FindListeners() As AddressCollection
        Dim c As New AddressCollection()
        For Each a In Bench.Analyzers.Keys.OrderBy(Function(k) k)
            c.Items.Add(New Address(CByte(a)))
        Next
        _status = GpibStatusFlags.Cmpl
        Return c
    End Function

    ''' <summary>Returns the analyzer's status byte and clears its RQS bit.</summary>
    Public Function SerialPoll(address As Address) As Byte
        Dim a = SimulatedAnalyzer.At(address.PrimaryAddress)
        If a Is Nothing Then _status = GpibStatusFlags.Err : Throw New GpibException(GpibError.Enol)
        Dim s = a.Stb
        a.Stb = CByte(s And Not &H40)
        _status = GpibStatusFlags.Cmpl
        Return s
    End Function
End Class

Public Class Device
    Private ReadOnly _pad As Byte
    Private _status As GpibStatusFlags = GpibStatusFlags.Cmpl
    Private _count As Integer
    Private _mask As GpibStatusFlags
    Private _callback As NotifyCallback

    ''' <summary>
    ''' The board number, secondary address and timeout are ignored in every constructor; a device
    ''' reaches the analyzer at its primary address only.
    ''' </summary>
    Public Sub New(boardNumber As Integer, primaryAddress As Byte)
        _pad = primaryAddress
    End Sub
    Public Sub New(boardNumber As Integer, primaryAddress As Byte, secondaryAddress As Byte)
        _pad = primaryAddress
    End Sub
    Public Sub New(boardNumber As Integer, primaryAddress As Byte, secondaryAddress As Byte, timeoutValue As TimeoutValue)
        _pad = primaryAddress
    End Sub

    Public Property DefaultBufferSize As Integer = 1000

    Public ReadOnly Property LastStatus As GpibStatusFlags
        Get
            Return _status
        End Get
    End Property

    Public ReadOnly Property LastCount As Integer
        Get
            Return _count
        End Get
    End Property

    Private Function Analyzer() As SimulatedAnalyzer
        Dim a = SimulatedAnalyzer.At(_pad)
        If a Is Nothing Then _status = GpibStatusFlags.Err : Throw New GpibException(GpibError.Enol)
        Return a
    End Function

    Public Sub Write(data As String)
        Dim ok = Analyzer().Execute(data)
        _count = data.Length
        _status = GpibStatusFlags.Cmpl
        ' A refused command does not throw. Instead, the callback runs synchronously inside Write
        ' and only on refusal, whereas NI-488.2 raises Notify callbacks asynchronously whenever a
        ' masked status bit becomes set.
        If Not ok AndAlso _callback IsNot Nothing AndAlso (_mask And GpibStatusFlags.Rqs) <> 0 Then
            _callback(Me, New NotifyData(GpibError.Esrq))
        End If
    End Sub

    ''' <summary>Reads the pending reply, at most DefaultBufferSize characters (the rest stays pending).</summary>
    Public Function ReadString() As String
        Dim a = Analyzer()
        Dim r = a.Reply
        ' With no reply pending, this throws at once, where the real driver waits for the device's
        ' timeout before reporting EABO.
        If r Is Nothing Then _status = GpibStatusFlags.Err Or GpibStatusFlags.Timo : Throw New GpibException(GpibError.Eabo)
        If r.Length > DefaultBufferSize Then
            a.Reply = r.Substring(DefaultBufferSize) : r = r.Substring(0, DefaultBufferSize)
            _status = GpibStatusFlags.Cmpl
        Else
            a.Reply = Nothing
            _status = GpibStatusFlags.Cmpl Or GpibStatusFlags.End
        End If
        _count = r.Length
        Return r
    End Function

    ''' <summary>Selected device clear: drops any pending reply.</summary>
    Public Sub Clear()
        Analyzer().Reply = Nothing
        _status = GpibStatusFlags.Cmpl
    End Sub

    ''' <summary>
    ''' Only sets the status; the simulated analyzer keeps no remote or local state.
    ''' </summary>
    Public Sub GoToLocal()
        _status = GpibStatusFlags.Cmpl
    End Sub

    ''' <summary>Calls back (synchronously) when a written command is refused and the analyzer requests service.</summary>
    Public Sub Notify(mask As GpibStatusFlags, callback As NotifyCallback, userData As Object)
        _mask = mask
        _callback = callback
    End Sub
End Class
