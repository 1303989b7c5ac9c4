' Stand-in, not the real instrument: a simulated Agilent E4440A / N9020A spectrum analyzer behind the
' NI4882 stand-in, one per address of SimulatedBench.Bench.Analyzers (state shared by every Device at
' that address). It answers the SCPI the SpectrumAnalyzer plug-in sends (ref/spectrum-analyzer.md
' §2.1-2.4); the trace is the bench's spectrum. As in IEEE 488.2, a new message drops an unread reply.
Imports System.Globalization
Imports System.Linq
Imports SimulatedBench

Friend Class SimulatedAnalyzer
    Private Shared ReadOnly All As New Dictionary(Of Integer, SimulatedAnalyzer)
    Private Shared ReadOnly Inv As CultureInfo = CultureInfo.InvariantCulture
    Private Shared ReadOnly Units As String() = {"DBM", "DBMV", "DBMA", "V", "W", "A", "DBUV", "DBUA", "DBUVM", "DBUAM", "DBPT", "DBG"}

    Public ReadOnly Model As String
    ''' <summary>The pending reply (Nothing when none).</summary>
    Public Reply As String
    ''' <summary>Status byte: a refused command sets ESB (32) and RQS (64).</summary>
    Public Stb As Byte
    Private Start, [Stop], Rbw, Vbw, Atten As Double
    Private Points, AverCount, FmtBits As Integer
    Private Unit, FmtName, TraceType, GainBand, Mode As String
    Private AverOn, GainOn, ContSweep As Boolean

    ''' <summary>The analyzer at an address, or Nothing when the bench has none there.</summary>
    Public Shared Function At(address As Integer) As SimulatedAnalyzer
        Dim model As String = Nothing, a As SimulatedAnalyzer = Nothing
        If Not Bench.Analyzers.TryGetValue(address, model) Then Return Nothing
        If Not All.TryGetValue(address, a) OrElse a.Model <> model Then
            a = New SimulatedAnalyzer(model)
            All(address) = a
        End If
        Return a
    End Function

    Private Sub New(model As String)
        Me.Model = model
        Reset()
    End Sub

    Private ReadOnly Property IsE4440A As Boolean
        Get
            Return Model.ToUpperInvariant().Contains("E4440A")
        End Get
    End Property

    Private Sub Reset()
        Start = If(IsE4440A, 0, 10000000.0) : [Stop] = 26500000000.0
        Points = If(IsE4440A, 601, 1001)
        Rbw = 3000000.0 : Vbw = 3000000.0 : Atten = 10
        AverCount = 100 : AverOn = False : TraceType = "WRIT"
        GainOn = False : GainBand = "LOW"
        Unit = "DBM" : FmtName = "ASC" : FmtBits = 8
        ContSweep = True : Mode = "SA"
    End Sub

    ''' <summary>Runs one message. A query leaves its reply pending; a refused one sets Stb and returns False.</summary>
    Public Function Execute(message As String) As Boolean
        Reply = Nothing
        Dim s = message.TrimEnd(ControlChars.Cr, ControlChars.Lf, " "c).Trim().TrimStart(":"c)
        Dim sp = s.IndexOf(" "c)
        Dim header = If(sp < 0, s, s.Substring(0, sp)).ToUpperInvariant()
        Dim arg = If(sp < 0, "", s.Substring(sp + 1).Trim().ToUpperInvariant())
        Dim query = header.EndsWith("?")
        ' Any keyword longer than four letters is cut to its short form, so a truncation such as
        ' FREQU is accepted here, where SCPI takes only the short form or the full long form.
        header = String.Join(":", header.TrimEnd("?"c).Split(":"c).Select(AddressOf ShortForm))
        If header.StartsWith("SENS:") Then header = header.Substring(5)
        Dim ok As Boolean
        Try
            If query Then
                Reply = Answer(header)
                ok = Reply IsNot Nothing
                If ok Then Reply &= vbLf
            Else
                ok = Apply(header, arg)
            End If
        Catch ex As Exception When TypeOf ex Is FormatException OrElse TypeOf ex Is OverflowException OrElse TypeOf ex Is InvalidCastException
            ok = False
        End Try
        Points = Math.Min(8192, Math.Max(If([Stop] = Start, 2, 101), Points))
        ' *ESE and *SRE are accepted but ignored, so both bits are set on every refused message;
        ' under IEEE 488.2 these bits are raised only where those enable registers allow it.
        If Not ok Then Stb = CByte(Stb Or &H60)
        Return ok
    End Function

    ''' <summary>SCPI short form of a keyword: 4 letters, 3 when the 4th is a vowel.</summary>
    Private Shared Function ShortForm(k As String) As String
        If k.StartsWith("*") OrElse k.Length <= 4 Then Return k
        Return k.Substring(0, If("AEIOU".IndexOf(k(3)) >= 0, 3, 4))
    End Function

    Private Function Apply(h As String, a As String) As Boolean
        Select Case h
            Case "*RST" : Reset()
            Case "*CLS" : Stb = 0
            Case "*ESE", "*SRE", "*WAI", "*OPC", "INIT", "INIT:IMM", "FORM:BORD", "ABOR"
            Case "FREQ:STAR" : Start = Num(a) : [Stop] = Math.Max([Stop], Start)
            Case "FREQ:STOP" : [Stop] = Num(a) : Start = Math.Min(Start, [Stop])
            Case "FREQ:CENT"
                Dim c = Num(a), w = [Stop] - Start
                Start = c - w / 2 : [Stop] = c + w / 2
            Case "FREQ:SPAN"
                Dim c = (Start + [Stop]) / 2, w = Math.Max(0, Num(a))
                Start = c - w / 2 : [Stop] = c + w / 2
            Case "SWE:POIN" : Points = CInt(Num(a))
            Case "BAND", "BAND:RES" : Rbw = Num(a)
            Case "BAND:VID" : Vbw = Num(a)
            Case "POW:ATT" : Atten = Num(a)
            Case "AVER", "AVER:STAT" : AverOn = OnOff(a)
            Case "AVER:COUN" : AverCount = CInt(Num(a))
            Case "POW:GAIN", "POW:GAIN:STAT" : GainOn = OnOff(a)
            Case "POW:GAIN:BAND"
                If a <> "LOW" AndAlso a <> "FULL" Then Return False
                GainBand = a
            Case "TRAC:TYPE"
                If Not {"WRIT", "AVER", "MAXH", "MINH"}.Contains(ShortForm(a)) Then Return False
                TraceType = ShortForm(a)
            Case "INIT:CONT" : ContSweep = OnOff(a)
            Case "UNIT:POW"
                If Not Units.Contains(a) Then Return False
                Unit = a
            Case "INST:SEL", "INST"
                If Not Catalog().Split(","c).Select(Function(m) m.Split(" "c)(0)).Contains(a) Then Return False
                Mode = a
            Case "FORM:TRAC:DATA", "FORM:DATA", "FORM"
                Dim p = a.Split(","c), bits = If(p.Length > 1, CInt(p(1).Trim()), 0)
                If p(0).StartsWith("ASC") Then
                    FmtName = "ASC" : FmtBits = 8
                ElseIf p(0).StartsWith("INT") AndAlso (bits = 32 OrElse bits = 0) Then
                    FmtName = "INT" : FmtBits = 32
                ElseIf p(0) = "REAL" AndAlso (bits = 32 OrElse bits = 64 OrElse bits = 0) Then
                    FmtName = "REAL" : FmtBits = If(bits = 64, 64, 32)
                Else
                    Return False
                End If
            Case Else : Return False
        End Select
        Return True
    End Function

    Private Function Answer(h As String) As String
        Select Case h
            Case "*IDN" : Return "Agilent Technologies," & Model & ",US00000000,A.11.21"
            Case "*OPC" : Return "1"
            Case "*STB" : Return CStr(Stb)
            Case "STAT:OPER:COND" : Return "0"
            Case "FREQ:STAR" : Return F(Start)
            Case "FREQ:STOP" : Return F([Stop])
            Case "FREQ:CENT" : Return F((Start + [Stop]) / 2)
            Case "FREQ:SPAN" : Return F([Stop] - Start)
            Case "SWE:POIN" : Return CStr(Points)
            Case "BAND", "BAND:RES" : Return F(Rbw)
            Case "BAND:VID" : Return F(Vbw)
            Case "POW:ATT" : Return F(Atten)
            Case "AVER", "AVER:STAT" : Return If(AverOn, "1", "0")
            Case "AVER:COUN" : Return CStr(AverCount)
            Case "POW:GAIN", "POW:GAIN:STAT" : Return If(GainOn, "1", "0")
            Case "POW:GAIN:BAND" : Return GainBand
            Case "TRAC:TYPE" : Return TraceType
            Case "INIT:CONT" : Return If(ContSweep, "1", "0")
            Case "UNIT:POW" : Return Unit
            Case "INST:SEL", "INST" : Return Mode
            Case "INST:CAT" : Return """" & Catalog() & """"
            Case "FORM:TRAC:DATA", "FORM:DATA", "FORM" : Return FmtName & "," & FmtBits
            Case "TRAC:DATA", "TRAC" : Return Trace()
        End Select
        Return Nothing
    End Function

    Private Function Catalog() As String
        Return If(IsE4440A, "SA,BASIC,SERVICE", "SA 1,BASIC 8")
    End Function

    ''' <summary>A number with an optional HZ/KHZ/MHZ/GHZ or DB suffix; a decimal comma is read as a point.</summary>
    Private Shared Function Num(a As String) As Double
        Dim suffix = {"GHZ", "MHZ", "KHZ", "HZ", "DB"}, mult = {1000000000.0, 1000000.0, 1000.0, 1, 1}
        Dim m = 1.0
        For i = 0 To suffix.Length - 1
            If a.EndsWith(suffix(i)) Then a = a.Substring(0, a.Length - suffix(i).Length) : m = mult(i) : Exit For
        Next
        ' A comma is read as a decimal point here, whereas SCPI uses the comma to separate
        ' parameters.
        Return Double.Parse(a.Trim().Replace(","c, "."c), NumberStyles.Float, Inv) * m
    End Function

    Private Shared Function F(v As Double) As String
        Return v.ToString("+0.00000000000E+000;-0.00000000000E+000", Inv)
    End Function

    ''' <summary>
    ''' SCPI also accepts any other number as a Boolean, rounded, with nonzero meaning ON; this stub
    ''' throws for such values, so the message is refused.
    ''' </summary>
    Private Shared Function OnOff(a As String) As Boolean
        If a = "ON" OrElse a = "1" Then Return True
        If a = "OFF" OrElse a = "0" Then Return False
        Throw New FormatException()
    End Function

    ''' <summary>The bench's level (nV rms at 50 ohm) in the current unit.</summary>
    Private Function Level(nV As Double) As Double
        Dim v = Math.Max(nV, 0.000001) * 0.000000001, i = v / 50
        Select Case Unit
            Case "DBMV" : Return 20 * Math.Log10(v * 1000.0)
            Case "DBUV", "DBUVM" : Return 20 * Math.Log10(v * 1000000.0)
            Case "DBMA" : Return 20 * Math.Log10(i * 1000.0)
            Case "DBUA", "DBUAM" : Return 20 * Math.Log10(i * 1000000.0)
            Case "V" : Return v
            Case "A" : Return i
            Case "W" : Return v * v / 50
            Case Else : Return 10 * Math.Log10(v * v / 50 * 1000)
        End Select
    End Function

    ''' <summary>One sweep: Points values from start to stop, ASCII or an IEEE block (big-endian).</summary>
    Private Function Trace() As String
        ' Only the span, point count, unit and format shape the data. The bandwidths, attenuation,
        ' POW:GAIN, averaging and trace type are stored and echoed back but never change the
        ' trace, unlike on a real analyzer.
        Dim v(Points - 1) As Double
        For k = 0 To Points - 1
            v(k) = Level(Bench.Amplitude((Start + ([Stop] - Start) * k / Math.Max(1, Points - 1)) / 1000000000.0))
        Next
        If FmtName = "ASC" Then Return String.Join(",", v.Select(Function(x) x.ToString("0.000000E+00", Inv)))
        Dim bytes As New List(Of Byte)
        For Each x In v
            Dim b = If(FmtName = "INT", BitConverter.GetBytes(CInt(Math.Round(x * 1000))),
                       If(FmtBits = 64, BitConverter.GetBytes(x), BitConverter.GetBytes(CSng(x))))
            If BitConverter.IsLittleEndian Then Array.Reverse(b)
            bytes.AddRange(b)
        Next
        Dim count = bytes.Count.ToString(Inv)
        Return "#" & count.Length & count & New String(bytes.Select(Function(c) ChrW(c)).ToArray())
    End Function
End Class
