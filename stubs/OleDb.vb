' Working replacement, not the real OLE DB provider: Mono does not implement System.Data.OleDb, so these
' OleDb* types (only the members FMRApp calls) run over SQLite through Mono.Data.Sqlite. The connection
' string's "Data Source=" is the SQLite file (other keys are ignored); Jet's "DELETE * FROM" is sent
' as "DELETE FROM". "?" parameters, [name] quoting and True/False literals need no change in SQLite.
Imports System.Data.Common
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Public NotInheritable Class OleDbConnectionStringBuilder
        Inherits DbConnectionStringBuilder
        Public Property Provider As String
            Get
                Return If(ContainsKey("Provider"), CStr(Me("Provider")), "")
            End Get
            Set(value As String)
                Me("Provider") = value
            End Set
        End Property
        Public Property DataSource As String
            Get
                Return If(ContainsKey("Data Source"), CStr(Me("Data Source")), "")
            End Get
            Set(value As String)
                Me("Data Source") = value
            End Set
        End Property
    End Class

    Public NotInheritable Class OleDbConnection
        Inherits DbConnection
        Friend ReadOnly Inner As New SqliteConnection()
        Private Conn As String = "", File As String = ""

        Public Sub New()
        End Sub
        Public Sub New(connectionString As String)
            Me.ConnectionString = connectionString
        End Sub

        Public Overrides Property ConnectionString As String
            Get
                Return Conn
            End Get
            Set(value As String)
                Conn = If(value, "")
                ' Only the Data Source reaches SQLite, so a missing or unknown Provider is never
                ' an error here, whereas the real OleDbConnection refuses a connection string that
                ' names no provider.
                File = New OleDbConnectionStringBuilder With {.ConnectionString = Conn}.DataSource
                If IO.Path.DirectorySeparatorChar = "/"c Then File = File.Replace("\", "/")
                Inner.ConnectionString = "Data Source=" & File
            End Set
        End Property
        Public Overrides ReadOnly Property Database As String = ""
        ''' <summary>
        ''' Returns the path after the slash conversion, not the Data Source exactly as written in
        ''' the connection string.
        ''' </summary>
        Public Overrides ReadOnly Property DataSource As String
            Get
                Return File
            End Get
        End Property
        Public Overrides ReadOnly Property ServerVersion As String
            Get
                Return Inner.ServerVersion
            End Get
        End Property
        Public Overrides ReadOnly Property State As ConnectionState
            Get
                Return Inner.State
            End Get
        End Property
        Public Overrides Sub Open()
            Inner.Open()
        End Sub
        Public Overrides Sub Close()
            Inner.Close()
        End Sub
        Public Overrides Sub ChangeDatabase(databaseName As String)
            Inner.ChangeDatabase(databaseName)
        End Sub
        ''' <summary>
        ''' The transaction handed back is a SqliteTransaction, not an OleDbTransaction, and a
        ''' command accepts only that type when one is assigned to it.
        ''' </summary>
        Protected Overrides Function BeginDbTransaction(isolationLevel As IsolationLevel) As DbTransaction
            Return Inner.BeginTransaction(isolationLevel)
        End Function
        Protected Overrides Function CreateDbCommand() As DbCommand
            Return New OleDbCommand("", Me)
        End Function
        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then Inner.Dispose()
            MyBase.Dispose(disposing)
        End Sub
    End Class

    Public NotInheritable Class OleDbCommand
        Inherits DbCommand
        Private ReadOnly C As New SqliteCommand()
        Private Conn As OleDbConnection, Text As String = ""

        Public Sub New()
        End Sub
        Public Sub New(cmdText As String, Optional connection As OleDbConnection = Nothing)
            CommandText = cmdText
            Me.Connection = connection
        End Sub

        ''' <summary>Jet SQL as given; SQLite gets it with "DELETE * FROM" made "DELETE FROM".</summary>
        Public Overrides Property CommandText As String
            Get
                Return Text
            End Get
            Set(value As String)
                Text = If(value, "")
                C.CommandText = Regex.Replace(Text, "^(\s*DELETE)\s+\*(\s+FROM\b)", "$1$2", RegexOptions.IgnoreCase)
            End Set
        End Property
        Public Shadows Property Connection As OleDbConnection
            Get
                Return Conn
            End Get
            Set(value As OleDbConnection)
                Conn = value
                C.Connection = If(value Is Nothing, Nothing, value.Inner)
            End Set
        End Property
        Protected Overrides Property DbConnection As DbConnection
            Get
                Return Conn
            End Get
            Set(value As DbConnection)
                Connection = CType(value, OleDbConnection)
            End Set
        End Property
        ''' <summary>Bound by position to the "?" marks; the names are not used.</summary>
        Public Shadows ReadOnly Property Parameters As SqliteParameterCollection
            Get
                ' The collection is Mono's SqliteParameterCollection rather than an
                ' OleDbParameterCollection, so callers work with SqliteParameter objects.
                Return C.Parameters
            End Get
        End Property
        Protected Overrides ReadOnly Property DbParameterCollection As DbParameterCollection
            Get
                Return C.Parameters
            End Get
        End Property
        Protected Overrides Property DbTransaction As DbTransaction
            Get
                Return C.Transaction
            End Get
            Set(value As DbTransaction)
                C.Transaction = CType(value, SqliteTransaction)
            End Set
        End Property
        Public Overrides Property CommandTimeout As Integer
            Get
                Return C.CommandTimeout
            End Get
            Set(value As Integer)
                C.CommandTimeout = value
            End Set
        End Property
        Public Overrides Property CommandType As CommandType
            Get
                Return C.CommandType
            End Get
            Set(value As CommandType)
                C.CommandType = value
            End Set
        End Property
        Public Overrides Property UpdatedRowSource As UpdateRowSource
            Get
                Return C.UpdatedRowSource
            End Get
            Set(value As UpdateRowSource)
                C.UpdatedRowSource = value
            End Set
        End Property
        Public Overrides Property DesignTimeVisible As Boolean
        Public Overrides Sub Cancel()
            C.Cancel()
        End Sub
        Public Overrides Sub Prepare()
            C.Prepare()
        End Sub
        Protected Overrides Function CreateDbParameter() As DbParameter
            Return C.CreateParameter()
        End Function
        Public Overrides Function ExecuteNonQuery() As Integer
            Return C.ExecuteNonQuery()
        End Function
        Public Overrides Function ExecuteScalar() As Object
            Return C.ExecuteScalar()
        End Function
        Public Shadows Function ExecuteReader() As OleDbDataReader
            Return CType(ExecuteDbDataReader(CommandBehavior.Default), OleDbDataReader)
        End Function
        Protected Overrides Function ExecuteDbDataReader(behavior As CommandBehavior) As DbDataReader
            Return New OleDbDataReader(C.ExecuteReader(behavior))
        End Function
        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then C.Dispose()
            MyBase.Dispose(disposing)
        End Sub
    End Class

    Public NotInheritable Class OleDbDataReader
        Inherits DbDataReader
        Private ReadOnly R As DbDataReader
        Friend Sub New(reader As DbDataReader)
            R = reader
        End Sub
        Public Overrides ReadOnly Property Depth As Integer
            Get
                Return R.Depth
            End Get
        End Property
        Public Overrides ReadOnly Property FieldCount As Integer
            Get
                Return R.FieldCount
            End Get
        End Property
        Public Overrides ReadOnly Property HasRows As Boolean
            Get
                Return R.HasRows
            End Get
        End Property
        Public Overrides ReadOnly Property IsClosed As Boolean
            Get
                Return R.IsClosed
            End Get
        End Property
        Public Overrides ReadOnly Property RecordsAffected As Integer
            Get
                Return R.RecordsAffected
            End Get
        End Property
        Default Public Overrides ReadOnly Property Item(ordinal As Integer) As Object
            Get
                Return R(ordinal)
            End Get
        End Property
        Default Public Overrides ReadOnly Property Item(name As String) As Object
            Get
                Return R(name)
            End Get
        End Property
        Public Overrides Function Read() As Boolean
            Return R.Read()
        End Function
        Public Overrides Function NextResult() As Boolean
            Return R.NextResult()
        End Function
        Public Overrides Sub Close()
            R.Close()
        End Sub
        Public Overrides Function GetSchemaTable() As DataTable
            Return R.GetSchemaTable()
        End Function
        Public Overrides Function GetEnumerator() As IEnumerator
            Return New DbEnumerator(Me)
        End Function
        Public Overrides Function GetName(i As Integer) As String
            Return R.GetName(i)
        End Function
        Public Overrides Function GetOrdinal(name As String) As Integer
            Return R.GetOrdinal(name)
        End Function
        Public Overrides Function GetDataTypeName(i As Integer) As String
            Return R.GetDataTypeName(i)
        End Function
        Public Overrides Function GetFieldType(i As Integer) As Type
            Return R.GetFieldType(i)
        End Function
        Public Overrides Function GetValue(i As Integer) As Object
            Return R.GetValue(i)
        End Function
        Public Overrides Function GetValues(values() As Object) As Integer
            Return R.GetValues(values)
        End Function
        Public Overrides Function IsDBNull(i As Integer) As Boolean
            Return R.IsDBNull(i)
        End Function
        Public Overrides Function GetBoolean(i As Integer) As Boolean
            Return R.GetBoolean(i)
        End Function
        Public Overrides Function GetByte(i As Integer) As Byte
            Return R.GetByte(i)
        End Function
        Public Overrides Function GetBytes(i As Integer, fieldOffset As Long, buffer() As Byte, bufferOffset As Integer, length As Integer) As Long
            Return R.GetBytes(i, fieldOffset, buffer, bufferOffset, length)
        End Function
        Public Overrides Function GetChar(i As Integer) As Char
            Return R.GetChar(i)
        End Function
        Public Overrides Function GetChars(i As Integer, fieldOffset As Long, buffer() As Char, bufferOffset As Integer, length As Integer) As Long
            Return R.GetChars(i, fieldOffset, buffer, bufferOffset, length)
        End Function
        Public Overrides Function GetDateTime(i As Integer) As Date
            Return R.GetDateTime(i)
        End Function
        Public Overrides Function GetDecimal(i As Integer) As Decimal
            Return R.GetDecimal(i)
        End Function
        Public Overrides Function GetDouble(i As Integer) As Double
            Return R.GetDouble(i)
        End Function
        Public Overrides Function GetFloat(i As Integer) As Single
            Return R.GetFloat(i)
        End Function
        Public Overrides Function GetGuid(i As Integer) As Guid
            Return R.GetGuid(i)
        End Function
        Public Overrides Function GetInt16(i As Integer) As Short
            Return R.GetInt16(i)
        End Function
        Public Overrides Function GetInt32(i As Integer) As Integer
            Return R.GetInt32(i)
        End Function
        Public Overrides Function GetInt64(i As Integer) As Long
            Return R.GetInt64(i)
        End Function
        Public Overrides Function GetString(i As Integer) As String
            Return R.GetString(i)
        End Function
    End Class

    Public NotInheritable Class OleDbDataAdapter
        Inherits DbDataAdapter
        Friend Builder As OleDbCommandBuilder
        Public Sub New(selectCommandText As String, selectConnection As OleDbConnection)
            SelectCommand = New OleDbCommand(selectCommandText, selectConnection)
        End Sub
        Public Shadows Property SelectCommand As OleDbCommand
            Get
                Return CType(MyBase.SelectCommand, OleDbCommand)
            End Get
            Set(value As OleDbCommand)
                MyBase.SelectCommand = value
            End Set
        End Property
        ''' <summary>Lets the command builder supply the insert/update/delete commands Update needs.</summary>
        Protected Overrides Sub OnRowUpdating(value As RowUpdatingEventArgs)
            If Builder IsNot Nothing Then Builder.RowUpdating(value)
        End Sub
    End Class

    Public NotInheritable Class OleDbCommandBuilder
        Inherits DbCommandBuilder
        ''' <summary>Rows are found by their key alone: SQLite keeps REAL as double, so comparing every
        ''' column against values read back as Single could miss the row.</summary>
        Public Sub New(adapter As OleDbDataAdapter)
            ' OverwriteChanges replaces DbCommandBuilder's default of CompareAllSearchableValues,
            ' so the generated UPDATE and DELETE statements match rows on the key only and do not
            ' detect concurrent changes.
            ConflictOption = ConflictOption.OverwriteChanges
            DataAdapter = adapter
        End Sub
        Friend Sub RowUpdating(e As RowUpdatingEventArgs)
            RowUpdatingHandler(e)
        End Sub
        Protected Overrides Sub SetRowUpdatingHandler(adapter As DbDataAdapter)
            ' This adapter has no RowUpdating event to subscribe to, so the builder stores itself
            ' on the adapter instead. The base class calls this method with the old adapter while
            ' it is still DataAdapter, to detach, and with the new one before it becomes
            ' DataAdapter, to attach; comparing against DataAdapter tells the two calls apart.
            CType(adapter, OleDbDataAdapter).Builder = If(adapter Is DataAdapter, Nothing, Me)
        End Sub
        ''' <summary>The builder reuses its parameters across rows and columns: bind each by its value's type.</summary>
        Protected Overrides Sub ApplyParameterInfo(p As DbParameter, row As DataRow, statementType As StatementType, whereClause As Boolean)
            ' Every parameter is left as DbType.Object, whereas the real OleDbCommandBuilder types
            ' each parameter from the column schema.
            p.DbType = DbType.Object
        End Sub
        Protected Overrides Function GetParameterName(parameterOrdinal As Integer) As String
            Return "p" & parameterOrdinal
        End Function
        Protected Overrides Function GetParameterName(parameterName As String) As String
            Return "@" & parameterName
        End Function
        Protected Overrides Function GetParameterPlaceholder(parameterOrdinal As Integer) As String
            Return "?"
        End Function
    End Class

End Namespace
