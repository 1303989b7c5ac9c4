' Stand-in, not the real host: the base class of the host's tests. It keeps results, parameters and
' result names, raises the events a test form listens to, and keeps the test's setup row in the
' setup database (plain SQL through the test's own connection type, values as parameters).
Imports System.Data.Common
Imports System.Windows.Forms

Public MustInherit Class clsQSTTestNET
    ''' <summary>The results of the runs, the newest at index 0.</summary>
    Public colResults As New List(Of ResultNet)
    Public colParameters As New List(Of clsTestParam)
    Public colResultNames As New List(Of ResultName)

    Private mCycles As Integer = 1
    Private mUserName As String = ""
    Private Shared ConnectionType As Type
    Friend Shell As TestShell

    Public Event NewDataAvailable(ByVal ColResultsCount As Integer, ByVal ColIDX As Integer, ByVal DataPointNum As Integer, ByVal SubsNum As Integer)
    Public Event NewInfoAvailable()
    Public Event NewResultsAvailable(ByVal CycNums As Integer())
    Public Event ResultsCleared(ByVal doRefreshPlot As Boolean)

    Public Property Setup As Short = 1
    Public Property AbortTest As Boolean
    ''' <summary>One flag per statistics column (Results columns 1-7): True hides it.</summary>
    Public Property StatsToHide As Boolean()

    Public Overridable Property Cycles As Integer
        Get
            Return mCycles
        End Get
        Set(value As Integer)
            mCycles = value
        End Set
    End Property

    ''' <summary>The name the user gave the test (its TestID until one is set).</summary>
    Public Property UserName As String
        Get
            Return If(mUserName = "", TestID, mUserName)
        End Get
        Set(value As String)
            mUserName = value
        End Set
    End Property

    Public ReadOnly Property Key As String
        Get
            Return TestID & ":" & Setup
        End Get
    End Property

    Protected Sub RaiseNewDataAvailable(ByVal ColResultsCount As Integer, ByVal ColIDX As Integer, ByVal DataPointNum As Integer, ByVal SubsNum As Integer)
        RaiseEvent NewDataAvailable(ColResultsCount, ColIDX, DataPointNum, SubsNum)
    End Sub
    Protected Sub RaiseNewInfoAvailable()
        RaiseEvent NewInfoAvailable()
    End Sub
    Protected Sub RaiseNewResultsAvailable(ByVal CycNums As Integer())
        RaiseEvent NewResultsAvailable(CycNums)
    End Sub
    Protected Sub RaiseResultsCleared(ByVal doRefreshPlot As Boolean)
        RaiseEvent ResultsCleared(doRefreshPlot)
    End Sub

    ''' <summary>Makes DBPtr a connection (of the caller's type) to the database file NewDBase; "" gives Nothing.</summary>
    Protected Sub GenericSetDBase(Of T As {DbConnection, New})(ByRef DBPtr As T, ByVal NewDBase As String)
        ConnectionType = GetType(T)
        DBPtr = If(NewDBase = "", Nothing, NewConnection(Of T)(NewDBase))
    End Sub

    ''' <summary>The setups (1 to the test's NumberOfSetups) that have no row in TableName.</summary>
    Protected Function GenericCheckRecords(ByVal NewDBase As String, ByVal TableName As String) As List(Of Short)
        Dim missing As New List(Of Short)
        Dim n As Short = If(Shell IsNot Nothing, Shell.NumberOfSetups, Setup)
        Dim ct = If(ConnectionType, If([GetType]().Assembly.GetType("System.Data.OleDb.OleDbConnection"), GetType(System.Data.OleDb.OleDbConnection)))
        Using cn = CType(Activator.CreateInstance(ct), DbConnection)
            cn.ConnectionString = ConnectionString(NewDBase)
            cn.Open()
            Dim present As New HashSet(Of Short)
            Using cmd = cn.CreateCommand()
                cmd.CommandText = "SELECT Setup FROM " & TableName
                Using r = cmd.ExecuteReader()
                    While r.Read()
                        If Not r.IsDBNull(0) Then present.Add(Convert.ToInt16(r.GetValue(0)))
                    End While
                End Using
            End Using
            For s As Short = 1 To n
                If Not present.Contains(s) Then missing.Add(s)
            Next
        End Using
        Return missing
    End Function

    ''' <summary>Deletes this setup's row from TableName.</summary>
    Protected Sub GenericRemoveRecord(ByVal DBPtr As DbConnection, ByVal TableName As String)
        If DBPtr Is Nothing Then Exit Sub
        Dim wasOpen = DBPtr.State = ConnectionState.Open
        If Not wasOpen Then DBPtr.Open()
        Try
            Using cmd = DBPtr.CreateCommand()
                cmd.CommandText = "DELETE FROM " & TableName & " WHERE Setup=?"
                Dim p = cmd.CreateParameter()
                p.ParameterName = "Setup"
                p.Value = CInt(Setup)
                cmd.Parameters.Add(p)
                cmd.ExecuteNonQuery()
            End Using
        Finally
            If Not wasOpen Then DBPtr.Close()
        End Try
    End Sub

    Private Shared Function ConnectionString(ByVal file As String) As String
        Dim b As New DbConnectionStringBuilder
        b("Provider") = "Microsoft.ACE.OLEDB.12.0"
        b("Data Source") = file
        Return b.ConnectionString
    End Function

    Private Shared Function NewConnection(Of T As {DbConnection, New})(ByVal file As String) As T
        Dim c As New T
        c.ConnectionString = ConnectionString(file)
        Return c
    End Function

    ''' <summary>Hides the statistics columns (1-7) of Grid that StatsToHide flags.</summary>
    Public Shared Sub RefreshStatColumns(ByVal Grid As DataGridView, ByVal StatsToHide As Boolean())
        For i = 1 To Math.Min(7, Grid.Columns.Count - 1)
            Grid.Columns(i).Visible = StatsToHide Is Nothing OrElse i > StatsToHide.Length OrElse Not StatsToHide(i - 1)
        Next
    End Sub

    Public MustOverride Sub RunTest()

    ''' <summary>Colour and line type of data column dataColIDX of result number ridx1 (1 = oldest).</summary>
    Public Overridable Sub GetSeriesColor(ByVal ridx1 As Integer, ByVal dataColIDX As Integer, ByRef cl As System.Drawing.Color, ByRef LineType As Integer)
        cl = ColorTransform.CreateSubsetColor(System.Drawing.Color.Blue, 8, (ridx1 + dataColIDX) Mod 8)
        LineType = 0
    End Sub

    Public Overridable Sub ClearResults(Optional ByVal doRefreshPlot As Boolean = False)
        colResults.Clear()
        RaiseResultsCleared(doRefreshPlot)
    End Sub

    Public Overridable Sub RemoveRecord()
    End Sub
    Public Overridable Function CheckRecords(ByVal NewDBase As String) As List(Of Short)
        Return New List(Of Short)
    End Function
    Public Overridable Sub RestoreParameters()
    End Sub
    Public Overridable Sub StoreParameters()
    End Sub
    Public Overridable Sub SetDBase(ByRef NewDBase As String, Optional ByRef voidParam As Object = Nothing)
    End Sub

    Public Overridable ReadOnly Property ContainsGraph As Short
        Get
            Return 0
        End Get
    End Property
    Public Overridable ReadOnly Property ContainsResultPerCycle As Boolean
        Get
            Return False
        End Get
    End Property
    Public Overridable ReadOnly Property DualChannelCapable As Boolean
        Get
            Return False
        End Get
    End Property
    Public Overridable ReadOnly Property FeatureVector As UInteger
        Get
            Return 0UI
        End Get
    End Property
    Public Overridable ReadOnly Property TestID As String
        Get
            Return [GetType]().Name
        End Get
    End Property
End Class
