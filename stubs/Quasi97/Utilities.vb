' Stand-in, not the real host: the host's shared helpers the plug-ins call (subset colours, peak marks
' on a chart, least-squares fits) and the host namespaces they import without using a member.
Imports System.Drawing
Imports Gigasoft.ProEssentials

Public NotInheritable Class ColorTransform
    Private Sub New()
    End Sub

    ''' <summary>Shade Index of Count of BaseColor: Index 0 is BaseColor, later ones are mixed towards white (Flag: towards black) up to 60 %.</summary>
    Public Shared Function CreateSubsetColor(ByVal BaseColor As Color, ByVal Count As Integer, ByVal Index As Integer, Optional ByVal Flag As Boolean = False) As Color
        Dim f = If(Count > 1, 0.6 * Math.Min(Math.Max(Index, 0), Count - 1) / (Count - 1), 0)
        Dim t = If(Flag, 0, 255)
        Return Color.FromArgb(BaseColor.A, CInt(BaseColor.R + (t - BaseColor.R) * f), CInt(BaseColor.G + (t - BaseColor.G) * f), CInt(BaseColor.B + (t - BaseColor.B) * f))
    End Function

    ''' <summary>Marks each found peak (x = frequency, y = amplitude; y = -1000: not found) on the chart as a
    ''' one-point subset (drawn as a circle) labelled with its position, after the subsets shown.</summary>
    Public Shared Sub AnnotatePeaks(ByVal Graph As Pesgo, ByVal Points As PointF())
        If Graph Is Nothing OrElse Points Is Nothing Then Return
        Dim found = Points.Where(Function(p) p.Y <> -1000).ToArray()
        If found.Length = 0 Then Return
        With Graph.PeData
            Dim first = .Subsets
            .Subsets = first + found.Length
            For i = 0 To found.Length - 1
                .X(first + i, -1) = CSng(.NullDataValueX)
                .Y(first + i, -1) = CSng(.NullDataValue)
                .X(first + i, 0) = found(i).X
                .Y(first + i, 0) = found(i).Y
                Graph.PePlot.SubsetColors(first + i) = Color.Red
                Graph.PePlot.SubsetLineTypes(first + i) = Enums.LineType.MediumSolid
                Graph.PeString.SubsetLabels(first + i) = "Peak " & found(i).X.ToString("0.###") & " / " & found(i).Y.ToString("0.##")
            Next
        End With
        Graph.Invalidate()
    End Sub
End Class

Public NotInheritable Class regress
    Private Sub New()
    End Sub

    ''' <summary>Straight line y = Offs + Slope*x through points 0..N; RSq = r². Returns 0, or -1 if there is no fit.</summary>
    Public Shared Function RegressionLin(ByRef x() As Double, ByRef y() As Double, ByVal N As Integer, ByRef Offs As Double, ByRef Slope As Double, ByRef RSq As Double) As Short
        Dim k = N + 1
        If k < 2 Then Return -1
        Dim mx, my, sxx, sxy, syy As Double
        For i = 0 To N
            mx += x(i) / k
            my += y(i) / k
        Next
        For i = 0 To N
            sxx += (x(i) - mx) ^ 2
            sxy += (x(i) - mx) * (y(i) - my)
            syy += (y(i) - my) ^ 2
        Next
        If sxx = 0 Then Return -1
        Slope = sxy / sxx
        Offs = my - Slope * mx
        RSq = If(syy = 0, 1, sxy * sxy / (sxx * syy))
        Return 0
    End Function

    ''' <summary>Parabola y = A2*x² + A1*x + A0 through points 0..N; RSq = r². Err (and the result) 0, or 1 if there is no fit.</summary>
    Public Shared Function RegressionQ(ByRef x() As Double, ByRef y() As Double, ByVal N As Integer, ByRef A2 As Double, ByRef A1 As Double, ByRef A0 As Double, ByRef RSq As Double, ByRef Err As Short) As Short
        Err = 1
        If N < 2 Then Return Err
        ' Fit in u = x - m (better conditioned), then expand back to x.
        Dim m = 0.0
        For i = 0 To N
            m += x(i) / (N + 1)
        Next
        Dim s(4), t(2) As Double
        For i = 0 To N
            Dim u = x(i) - m
            For p = 0 To 4
                s(p) += u ^ p
            Next
            For p = 0 To 2
                t(p) += y(i) * u ^ p
            Next
        Next
        Dim det = Det3(s(0), s(1), s(2), s(1), s(2), s(3), s(2), s(3), s(4))
        If det = 0 Then Return Err
        Dim c0 = Det3(t(0), s(1), s(2), t(1), s(2), s(3), t(2), s(3), s(4)) / det
        Dim c1 = Det3(s(0), t(0), s(2), s(1), t(1), s(3), s(2), t(2), s(4)) / det
        Dim c2 = Det3(s(0), s(1), t(0), s(1), s(2), t(1), s(2), s(3), t(2)) / det
        A2 = c2
        A1 = c1 - 2 * c2 * m
        A0 = c2 * m * m - c1 * m + c0
        Dim my = t(0) / s(0), ssr, sst As Double
        For i = 0 To N
            ssr += (y(i) - (A2 * x(i) * x(i) + A1 * x(i) + A0)) ^ 2
            sst += (y(i) - my) ^ 2
        Next
        RSq = If(sst = 0, 1, 1 - ssr / sst)
        Err = 0
        Return Err
    End Function

    Private Shared Function Det3(a As Double, b As Double, c As Double, d As Double, e As Double, f As Double, g As Double, h As Double, i As Double) As Double
        Return a * (e * i - f * h) - b * (d * i - f * g) + c * (d * h - e * g)
    End Function
End Class

' Host namespaces the plug-ins name in Imports only.
Public NotInheritable Class QuasiCls
End Class
Public NotInheritable Class Grading
End Class
Public NotInheritable Class qstUtil
End Class

''' <summary>Stand-in: the VB6 colour constants the host's library makes visible to its plug-ins.</summary>
Public Module VBColorConstants
    Public Const vbRed As Integer = &HFF
    Public Const vbBlue As Integer = &HFF0000
End Module
