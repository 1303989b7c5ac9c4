' Stand-in, not the real Gigasoft ProEssentials Pesgo chart control: it keeps every value set on it
' (the X/Y data as flat subset-major buffers, Points values per subset) and paints each subset as a
' polyline with the title and axis labels. Only the members the project's code uses.
Option Strict On
Imports System.Drawing
Imports System.Windows.Forms
Imports Gigasoft.ProEssentials.Enums

Public Class Pesgo
    Inherits UserControl

    Private Shared ReadOnly Charts As New Dictionary(Of Integer, Pesgo)
    Private Shared LastHandle As Integer
    Private Shared ReadOnly Palette As Color() = {Color.Blue, Color.Red, Color.Green, Color.Magenta, Color.DarkOrange, Color.Teal}

    Friend XBuf As Single() = New Single(0) {}
    Friend YBuf As Single() = New Single(0) {}

    Public ReadOnly Property PeString As New PesgoString
    Public ReadOnly Property PeData As PesgoData
    Public ReadOnly Property PePlot As New PesgoPlot
    Public ReadOnly Property PeGrid As PesgoGrid
    Public ReadOnly Property PeUserInterface As New PesgoUserInterface
    Public ReadOnly Property PeConfigure As New PesgoConfigure
    Public ReadOnly Property PeLegend As New PesgoLegend
    Public ReadOnly Property PeAnnotation As New PesgoAnnotation
    Public ReadOnly Property PeFunction As PesgoFunction
    Public ReadOnly Property PeSpecial As PesgoSpecial
    Public ReadOnly Property PeColor As New PesgoColor

    Public Sub New()
        PeData = New PesgoData(Me)
        PeGrid = New PesgoGrid(Me)
        PeFunction = New PesgoFunction(Me)
        SyncLock Charts
            LastHandle += 1
            PeSpecial = New PesgoSpecial(LastHandle)
            Charts(LastHandle) = Me
        End SyncLock
        BackColor = Color.White
        DoubleBuffered = True
        ResizeRedraw = True
    End Sub

    Friend Shared Function ByHandle(hObject As Integer) As Pesgo
        SyncLock Charts
            Dim c As Pesgo = Nothing
            Charts.TryGetValue(hObject, c)
            Return c
        End SyncLock
    End Function

    Protected Overrides Sub Dispose(disposing As Boolean)
        SyncLock Charts
            Charts.Remove(PeSpecial.HObject)
        End SyncLock
        MyBase.Dispose(disposing)
    End Sub

    ' The buffers hold Points * Subsets cells; they grow when written past the end.
    Friend Sub SetCells(cells As Integer, Optional keepLarger As Boolean = False)
        If cells < 1 Then cells = 1
        If keepLarger AndAlso cells <= XBuf.Length Then Return
        ReDim Preserve XBuf(cells - 1)
        ReDim Preserve YBuf(cells - 1)
    End Sub

    Friend Function Buffer(nProperty As Integer) As Single()
        ' Only the X and Y data buffers can be reached by property id, and any other id throws
        ' ArgumentException. The ProEssentials raw property calls accept many more property ids.
        If nProperty = 2135 Then Return XBuf
        If nProperty = 2140 Then Return YBuf
        Throw New ArgumentException("Unknown property id " & nProperty)
    End Function

    ' The subsets to draw: RandomSubsetsToGraph when it has entries, else all of them.
    Friend Function ShownSubsets() As List(Of Integer)
        Dim l As New List(Of Integer)
        For Each s In PeData.GraphList.Items
            If s >= 0 AndAlso s < PeData.Subsets AndAlso Not l.Contains(s) Then l.Add(s)
        Next
        If l.Count = 0 Then
            For s = 0 To PeData.Subsets - 1
                l.Add(s)
            Next
        End If
        Return l
    End Function

    Friend Function PointOf(s As Integer, p As Integer, ByRef x As Single, ByRef y As Single) As Boolean
        Dim i = s * PeData.Points + p
        If i >= XBuf.Length Then Return False
        x = XBuf(i) : y = YBuf(i)
        Return x <> CSng(PeData.NullDataValueX) AndAlso y <> CSng(PeData.NullDataValue) AndAlso Not Single.IsNaN(x) AndAlso Not Single.IsNaN(y)
    End Function

    ' Range of the shown data (x0, x1, y0, y1); False when there is no point.
    Friend Function DataRange(ByRef x0 As Single, ByRef x1 As Single, ByRef y0 As Single, ByRef y1 As Single) As Boolean
        Dim any = False, x, y As Single
        For Each s In ShownSubsets()
            For p = 0 To PeData.Points - 1
                If Not PointOf(s, p, x, y) Then Continue For
                If Not any Then
                    x0 = x : x1 = x : y0 = y : y1 = y : any = True
                Else
                    x0 = Math.Min(x0, x) : x1 = Math.Max(x1, x) : y0 = Math.Min(y0, y) : y1 = Math.Max(y1, y)
                End If
            Next
        Next
        Return any
    End Function

    ''' <summary>
    ''' Only a fixed layout is painted here: the title, a frame, the axis labels, the end values of
    ''' each axis, one polyline per shown subset and the subset labels at the top right. Most of the
    ''' stored settings, such as plotting method, point size, legend, annotations, zooming, cursor
    ''' prompts and QuickStyle, never affect drawing. In ProEssentials those settings change how the
    ''' chart is drawn and handled.
    ''' </summary>
    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        MyBase.OnPaint(e)
        Dim g = e.Graphics
        Dim plot As New Rectangle(70, 30, Width - 90, Height - 70)
        If plot.Width < 10 OrElse plot.Height < 10 Then Return
        Using f As New Font(Font.FontFamily, 10, FontStyle.Bold)
            Dim title = PeString.MainTitle & If(String.IsNullOrEmpty(PeString.SubTitle), "", " - " & PeString.SubTitle)
            g.DrawString(title, f, Brushes.Black, (Width - g.MeasureString(title, f).Width) / 2, 6)
        End Using
        g.DrawRectangle(Pens.Black, plot)
        g.DrawString(PeString.XAxisLabel, Font, Brushes.Black, plot.Left + (plot.Width - g.MeasureString(PeString.XAxisLabel, Font).Width) / 2, plot.Bottom + 18)
        Dim st = g.Save()
        g.TranslateTransform(4, plot.Top + (plot.Height + g.MeasureString(PeString.YAxisLabel, Font).Width) / 2)
        g.RotateTransform(-90)
        g.DrawString(PeString.YAxisLabel, Font, Brushes.Black, 0, 0)
        g.Restore(st)

        Dim x0, x1, y0, y1 As Single
        If Not DataRange(x0, x1, y0, y1) Then Return
        ' Only the Y maximum is applied, and only when ManualScaleControlY is Max.
        ' ManualScaleControlX and the X range are stored but ignored, whereas ProEssentials scales
        ' an axis manually from its own settings.
        If PeGrid.Configure.ManualScaleControlY = ManualScaleControl.Max Then y1 = CSng(PeGrid.Configure.ManualMaxY)
        If x1 <= x0 Then x0 -= 1 : x1 += 1
        If y1 <= y0 Then y0 -= 1 : y1 += 1
        g.DrawString(x0.ToString("G4"), Font, Brushes.Black, plot.Left, plot.Bottom + 2)
        Dim sx1 = x1.ToString("G4")
        g.DrawString(sx1, Font, Brushes.Black, plot.Right - g.MeasureString(sx1, Font).Width, plot.Bottom + 2)
        g.DrawString(y1.ToString("G4"), Font, Brushes.Black, 18, plot.Top)
        g.DrawString(y0.ToString("G4"), Font, Brushes.Black, 18, plot.Bottom - Font.Height)

        g.SetClip(plot)
        Dim ly = plot.Top + 2
        For Each s In ShownSubsets()
            Dim c = PePlot.SubsetColorList.Item(s)
            If c.IsEmpty Then c = Palette(s Mod Palette.Length)
            Dim pts As New List(Of PointF)
            Dim x, y As Single
            For p = 0 To PeData.Points - 1
                If PointOf(s, p, x, y) Then pts.Add(New PointF(plot.Left + (x - x0) / (x1 - x0) * plot.Width, plot.Bottom - (y - y0) / (y1 - y0) * plot.Height))
            Next
            Using pen As New Pen(c, If(PePlot.LineTypeList.Item(s) = LineType.MediumSolid, 2.0F, 1.0F))
                If pts.Count > 1 Then g.DrawLines(pen, pts.ToArray())
                If pts.Count = 1 Then g.DrawEllipse(pen, pts(0).X - 2, pts(0).Y - 2, 4, 4)
            End Using
            Dim lbl = PeString.SubsetLabelList.Item(s)
            If Not String.IsNullOrEmpty(lbl) Then
                Using b As New SolidBrush(c)
                    g.DrawString(lbl, Font, b, plot.Right - g.MeasureString(lbl, Font).Width - 2, ly)
                End Using
                ly += Font.Height
            End If
        Next
    End Sub
End Class

' A list indexed from 0 that grows when written past its end; reading past the end gives Nothing.
Friend Class GrowList(Of T)
    Friend ReadOnly Items As New List(Of T)
    Friend Property Item(i As Integer) As T
        Get
            If i < 0 OrElse i >= Items.Count Then Return Nothing
            Return Items(i)
        End Get
        Set(v As T)
            If i < 0 Then Return
            While Items.Count <= i
                Items.Add(Nothing)
            End While
            Items(i) = v
        End Set
    End Property
End Class

Public Class PesgoString
    Public Property MainTitle As String = ""
    Public Property SubTitle As String = ""
    Public Property XAxisLabel As String = ""
    Public Property YAxisLabel As String = ""
    Public Property RYAxisLabel As String = ""
    Friend ReadOnly SubsetLabelList As New GrowList(Of String)
    Public Property SubsetLabels(index As Integer) As String
        Get
            Return SubsetLabelList.Item(index)
        End Get
        Set(value As String)
            SubsetLabelList.Item(index) = value
        End Set
    End Property
End Class

Public Class PesgoData
    Private ReadOnly Chart As Pesgo
    Private mPoints As Integer = 1, mSubsets As Integer = 1
    Friend ReadOnly GraphList As New GrowList(Of Integer)
    Friend Sub New(chart As Pesgo)
        Me.Chart = chart
    End Sub
    Public Property Subsets As Integer
        Get
            Return mSubsets
        End Get
        Set(value As Integer)
            mSubsets = Math.Max(1, value)
            Chart.SetCells(mPoints * mSubsets)
        End Set
    End Property
    Public Property Points As Integer
        Get
            Return mPoints
        End Get
        Set(value As Integer)
            mPoints = Math.Max(1, value)
            Chart.SetCells(mPoints * mSubsets)
        End Set
    End Property
    Public Property X(subset As Integer, point As Integer) As Single
        Get
            Return Cell(Chart.XBuf, subset, point)
        End Get
        Set(value As Single)
            SetCell(2135, subset, point, value)
        End Set
    End Property
    Public Property Y(subset As Integer, point As Integer) As Single
        Get
            Return Cell(Chart.YBuf, subset, point)
        End Get
        Set(value As Single)
            SetCell(2140, subset, point, value)
        End Set
    End Property
    Private Function Cell(buf As Single(), subset As Integer, point As Integer) As Single
        Dim i = subset * mPoints + point
        If point < 0 OrElse i >= buf.Length Then Return 0
        Return buf(i)
    End Function
    ' Point -1 sets every point of the subset.
    Private Sub SetCell(prop As Integer, subset As Integer, point As Integer, value As Single)
        If subset < 0 Then Return
        Dim first = subset * mPoints + Math.Max(point, 0)
        Dim last = If(point < 0, subset * mPoints + mPoints - 1, first)
        Chart.SetCells(last + 1, True)
        Dim buf = Chart.Buffer(prop)
        For i = first To last
            buf(i) = value
        Next
    End Sub
    Public Property NullDataValue As Double = -99999
    Public Property NullDataValueX As Double = -99999
    Public Property SubsetByPoint As Boolean
    Public Property ScaleForXData As Integer
    Public Property ScaleForYData As Integer
    Public Property AutoScaleData As Boolean
    ' Index -1 empties the list (all subsets are drawn while it is empty).
    Public Property RandomSubsetsToGraph(index As Integer) As Integer
        Get
            Return GraphList.Item(index)
        End Get
        Set(value As Integer)
            If index < 0 Then GraphList.Items.Clear() Else GraphList.Item(index) = value
        End Set
    End Property
End Class

Public Class PesgoPlot
    Public Property Method As SGraphPlottingMethod
    Public Property PointSize As PointSize
    Public Property DataShadows As DataShadows
    Public Property RYAxisComparisonSubsets As Integer
    Public ReadOnly Property [Option] As New PesgoPlotOption
    Friend ReadOnly MethodList As New GrowList(Of SGraphPlottingMethod)
    Friend ReadOnly LineTypeList As New GrowList(Of LineType)
    Friend ReadOnly SubsetColorList As New GrowList(Of Color)
    Public Property Methods(index As Integer) As SGraphPlottingMethod
        Get
            Return MethodList.Item(index)
        End Get
        Set(value As SGraphPlottingMethod)
            MethodList.Item(index) = value
        End Set
    End Property
    Public Property SubsetLineTypes(index As Integer) As LineType
        Get
            Return LineTypeList.Item(index)
        End Get
        Set(value As LineType)
            LineTypeList.Item(index) = value
        End Set
    End Property
    Public Property SubsetColors(index As Integer) As Color
        Get
            Return SubsetColorList.Item(index)
        End Get
        Set(value As Color)
            SubsetColorList.Item(index) = value
        End Set
    End Property
End Class

Public Class PesgoPlotOption
    Public Property NullDataGaps As Boolean
    Public Property CurveGranularity As CurveGranularity
    Public Property SortPlotMethods As Boolean
End Class

Public Class PesgoGrid
    Public ReadOnly Property Configure As PesgoGridConfigure
    Public ReadOnly Property [Option] As New PesgoGridOption
    Friend Sub New(chart As Pesgo)
        Configure = New PesgoGridConfigure(chart)
    End Sub
End Class

Public Class PesgoGridConfigure
    Private ReadOnly Chart As Pesgo
    Private mMaxY As Double
    Friend Sub New(chart As Pesgo)
        Me.Chart = chart
    End Sub
    Public Property ManualScaleControlX As ManualScaleControl
    Public Property ManualScaleControlY As ManualScaleControl
    Public Property XAxisScaleControl As ScaleControl
    Public Property YAxisScaleControl As ScaleControl
    Public Property AutoMinMaxPadding As Integer
    ' While Y is auto-scaled this reads the top of the data's range.
    Public Property ManualMaxY As Double
        Get
            Dim x0, x1, y0, y1 As Single
            If ManualScaleControlY = ManualScaleControl.None AndAlso Chart.DataRange(x0, x1, y0, y1) Then Return y1
            Return mMaxY
        End Get
        Set(value As Double)
            mMaxY = value
        End Set
    End Property
End Class

Public Class PesgoGridOption
    Public Property MultiAxesSeparators As MultiAxesSeparators
End Class

Public Class PesgoUserInterface
    Public ReadOnly Property Allow As New PesgoAllow
    Public ReadOnly Property Cursor As New PesgoCursor
End Class

Public Class PesgoAllow
    Public Property Zooming As AllowZooming
End Class

Public Class PesgoCursor
    Public Property PromptTracking As Boolean
    Public Property PromptStyle As CursorPromptStyle
End Class

Public Class PesgoConfigure
    Public Property PrepareImages As Boolean
    Public Property CacheBmp As Boolean
End Class

Public Class PesgoLegend
    Public Property Location As LegendLocation
    Private ReadOnly ToLegend As New GrowList(Of Integer)
    Private ReadOnly Texts As New GrowList(Of String)
    Private ReadOnly Colors As New GrowList(Of Color)
    Private ReadOnly Types As New GrowList(Of Integer)
    Public Property SubsetsToLegend(index As Integer) As Integer
        Get
            Return ToLegend.Item(index)
        End Get
        Set(value As Integer)
            ToLegend.Item(index) = value
        End Set
    End Property
    Public Property AnnotationText(index As Integer) As String
        Get
            Return Texts.Item(index)
        End Get
        Set(value As String)
            Texts.Item(index) = value
        End Set
    End Property
    Public Property AnnotationColor(index As Integer) As Color
        Get
            Return Colors.Item(index)
        End Get
        Set(value As Color)
            Colors.Item(index) = value
        End Set
    End Property
    Public Property AnnotationType(index As Integer) As Integer
        Get
            Return Types.Item(index)
        End Get
        Set(value As Integer)
            Types.Item(index) = value
        End Set
    End Property
End Class

Public Class PesgoAnnotation
    Public Property Show As Boolean
End Class

Public Class PesgoFunction
    Private ReadOnly Chart As Pesgo
    Public ReadOnly Property Dialog As PesgoDialog
    Friend Sub New(chart As Pesgo)
        Me.Chart = chart
        Dialog = New PesgoDialog(chart)
    End Sub
    ''' <summary>
    ''' This only invalidates the control, so stored values show on the next paint whether or not it
    ''' is called. In ProEssentials, property changes take effect only after this reinitialization.
    ''' </summary>
    Public Sub ReinitializeResetImage()
        Chart.Invalidate()
    End Sub
    Public Sub PartialReinitializeResetImage()
        Chart.Invalidate()
    End Sub
End Class

Public Class PesgoDialog
    Private ReadOnly Chart As Pesgo
    Friend Sub New(chart As Pesgo)
        Me.Chart = chart
    End Sub
    ' Copies the data to the clipboard: a header row, then one row per point with an X and a Y
    ' column per subset, tab-separated.
    Public Sub TextExport()
        ' The export goes straight to the clipboard without showing any dialog. In ProEssentials,
        ' this call opens its text export dialog for the user.
        Dim sb As New System.Text.StringBuilder
        Dim d = Chart.PeData
        For s = 0 To d.Subsets - 1
            Dim lbl = If(Chart.PeString.SubsetLabels(s), "Subset " & (s + 1))
            sb.Append(If(s > 0, vbTab, "")).Append(lbl & " X" & vbTab & lbl & " Y")
        Next
        sb.AppendLine()
        For p = 0 To d.Points - 1
            For s = 0 To d.Subsets - 1
                sb.Append(If(s > 0, vbTab, "")).Append(d.X(s, p).ToString() & vbTab & d.Y(s, p).ToString())
            Next
            sb.AppendLine()
        Next
        Try
            Clipboard.SetText(sb.ToString())
        Catch ex As Exception
            ' No clipboard (e.g. Mono without an X clipboard owner): nothing to copy to.
        End Try
    End Sub
End Class

Public Class PesgoSpecial
    Public ReadOnly Property HObject As Integer
    Public Property AutoImageReset As Boolean
    Friend Sub New(handle As Integer)
        HObject = handle
    End Sub
End Class

Public Class PesgoColor
    Public Property QuickStyle As QuickStyle
End Class

' The raw property calls on a chart's handle; 2135 is the X buffer and 2140 the Y buffer.
Public NotInheritable Class Api
    Private Sub New()
    End Sub

    ' Copies the buffer into lpData (as many cells as both hold); returns the count copied.
    Public Shared Function PEvgetW(ByVal hObject As Integer, ByVal nProperty As Integer, ByVal lpData As Single()) As Integer
        Dim buf = Pesgo.ByHandle(hObject).Buffer(nProperty)
        Dim n = Math.Min(buf.Length, lpData.Length)
        Array.Copy(buf, lpData, n)
        Return n
    End Function

    ' Writes nCount cells from nStartingCell: copied from lpData when it is an array, else all set
    ' to lpMemSetValue. The buffer grows when needed. Returns the count written.
    Public Shared Function PEvsetEx(ByVal hObject As Integer, ByVal nProperty As Integer, ByVal nStartingCell As Integer, ByVal nCount As Integer, ByVal lpData As Object, ByVal lpMemSetValue As Object) As Integer
        Dim chart = Pesgo.ByHandle(hObject)
        If nCount <= 0 Then Return 0
        chart.SetCells(nStartingCell + nCount, True)
        Dim buf = chart.Buffer(nProperty)
        Dim src = TryCast(lpData, Array)
        For i = 0 To nCount - 1
            buf(nStartingCell + i) = If(src IsNot Nothing, Convert.ToSingle(src.GetValue(i)), Convert.ToSingle(lpMemSetValue))
        Next
        chart.Invalidate()
        Return nCount
    End Function
End Class
