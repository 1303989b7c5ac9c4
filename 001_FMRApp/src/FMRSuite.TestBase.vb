''' <summary>
''' Abstract base class whose RaiseNewStatChartPoint helper lets derived classes fire the
''' NewStatChartPoint event, since a derived class cannot raise an inherited event directly.
''' </summary>
Public MustInherit Class FMRSuiteTest

    Inherits Quasi97.clsQSTTestNET


    Public Event NewStatChartPoint(ByVal ColResultsCount As Integer, ByVal RowIDX As Integer, ByVal CycleIDX As Integer, ByVal Subsnum As Integer, ByVal subsLabel As String)
    Public WithEvents ResultDefs As clsResultsDefinition
    ''' <summary>
    ''' Callers may omit Subsnum and subsLabel; the defaults are passed to handlers unchanged.
    ''' </summary>
    Public Sub RaiseNewStatChartPoint(ByVal ColResultsCount As Integer, ByVal RowIDX As Integer, ByVal CycleIDX As Integer, Optional ByVal Subsnum As Integer = -1, Optional ByVal subsLabel As String = "")
        RaiseEvent NewStatChartPoint(ColResultsCount, RowIDX, CycleIDX, Subsnum, subsLabel)
    End Sub

End Class
