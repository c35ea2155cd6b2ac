' Stand-in for the Jet database engine behind System.Data.OleDb, which Mono does not implement:
' the types and members that DataRep and TISS call, over SQLite (Mono.Data.Sqlite). A .mdb file here
' is a SQLite database made from the schema in db/. The Jet SQL that the programs send is translated
' so that SQLite does the same work, and SQLite's errors come back as OleDbException.
Imports System.Collections.Generic
Imports System.Data.Common
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Public Class OleDbConnection
        Implements IDisposable

        Friend ReadOnly Sqlite As New SqliteConnection()
        Private _connectionString As String = String.Empty

        Public Sub New()
        End Sub

        Public Sub New(ByVal connectionString As String)
            Me.ConnectionString = connectionString
        End Sub

        Public Property ConnectionString() As String
            Get
                Return _connectionString
            End Get
            Set(ByVal value As String)
                _connectionString = value
                ' FailIfMissing: a missing file fails to open, as with Jet, instead of being created.
                Sqlite.ConnectionString = "Data Source=" & DataSource(value) & ";FailIfMissing=True"
            End Set
        End Property

        Public ReadOnly Property State() As ConnectionState
            Get
                Return Sqlite.State
            End Get
        End Property

        Public Sub Open()
            Jet.Run(Function() Jet.Open(Sqlite))
        End Sub

        Public Sub Close()
            Sqlite.Close()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Close()
        End Sub

        ''' <summary>The Data Source of a Jet connection string, backslashes taken as separators.</summary>
        Friend Shared Function DataSource(ByVal connectionString As String) As String
            For Each part As String In connectionString.Split(";"c)
                Dim pair() As String = part.Split(New Char() {"="c}, 2)
                If pair.Length = 2 AndAlso String.Equals(pair(0).Trim, "Data Source", StringComparison.OrdinalIgnoreCase) Then
                    Return pair(1).Trim.Replace("\", "/")
                End If
            Next
            Return String.Empty
        End Function
    End Class

    Public Class OleDbCommand
        Implements IDisposable

        Public Property CommandText() As String
        Public Property CommandType() As CommandType
        Public Property Connection() As OleDbConnection
        Public ReadOnly Property Parameters() As New OleDbParameterCollection

        Public Sub New()
        End Sub

        Public Sub New(ByVal cmdText As String, ByVal connection As OleDbConnection)
            CommandText = cmdText
            Me.Connection = connection
        End Sub

        Public Function ExecuteNonQuery() As Integer
            Return Jet.Run(Function() Prepare().ExecuteNonQuery())
        End Function

        Public Function ExecuteReader() As OleDbDataReader
            Return New OleDbDataReader(Jet.Run(Function() Prepare().ExecuteReader()))
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub

        ''' <summary>The SQLite command for the Jet SQL, its ? markers bound by position.</summary>
        Friend Function Prepare() As SqliteCommand
            Dim cmd As New SqliteCommand(Jet.Translate(CommandText, Connection.Sqlite), Connection.Sqlite)
            For Each value As Object In Parameters.Values
                cmd.Parameters.Add(New SqliteParameter() With {.Value = value})
            Next
            Return cmd
        End Function
    End Class

    Public Class OleDbParameterCollection
        Friend ReadOnly Values As New List(Of Object)

        ''' <summary>Jet binds by position: the name is not used.</summary>
        Public Sub AddWithValue(ByVal parameterName As String, ByVal value As Object)
            Values.Add(value)
        End Sub
    End Class

    Public Class OleDbDataReader
        Private ReadOnly reader As SqliteDataReader

        Friend Sub New(ByVal reader As SqliteDataReader)
            Me.reader = reader
        End Sub

        Public ReadOnly Property HasRows() As Boolean
            Get
                Return reader.HasRows
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal name As String) As Object
            Get
                Return reader(name)
            End Get
        End Property

        Public Function Read() As Boolean
            Return Jet.Run(Function() reader.Read())
        End Function

        Public Sub Close()
            reader.Close()
        End Sub
    End Class

    Public Class OleDbDataAdapter
        Implements IDisposable

        Private ReadOnly selectCommand As OleDbCommand

        Public Sub New(ByVal selectCommandText As String, ByVal selectConnection As OleDbConnection)
            selectCommand = New OleDbCommand(selectCommandText, selectConnection)
        End Sub

        ''' <summary>Opens the connection if it is closed, and closes it again, as ADO.NET does.</summary>
        Public Function Fill(ByVal dataSet As DataSet) As Integer
            Using adapter As New SqliteDataAdapter(selectCommand.Prepare())
                Return Jet.Run(Function() adapter.Fill(dataSet))
            End Using
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class OleDbException
        Inherits DbException

        Public ReadOnly Property Errors() As OleDbError()

        ''' <summary>Jet's error number is the SQLState; for SQLite's errors, SQLite's code.</summary>
        Friend Sub New(ByVal code As Integer, ByVal message As String)
            MyBase.New(message)
            Errors = New OleDbError() {New OleDbError(CStr(code), code, message)}
        End Sub
    End Class

    Public Class OleDbError
        Public ReadOnly Property SQLState() As String
        Public ReadOnly Property NativeError() As Integer
        Public ReadOnly Property Message() As String

        Friend Sub New(ByVal sqlState As String, ByVal nativeError As Integer, ByVal message As String)
            Me.SQLState = sqlState
            Me.NativeError = nativeError
            Me.Message = message
        End Sub
    End Class

    ''' <summary>What Jet does that SQLite does another way.</summary>
    Friend Module Jet
        Private ReadOnly CreateIndex As New Regex("^\s*CREATE\s+(UNIQUE\s+)?INDEX\s+(\[[^\]]+\]|\S+)\s+ON\s+(\[[^\]]+\]|\S+)\s*(\([^)]*\))\s*(WITH\s+(PRIMARY|IGNORE\s+NULL))?\s*$", RegexOptions.IgnoreCase)
        ' SQLite keeps this suffix on the index that stands for a table's primary key.
        Private Const Primary As String = ".primary"

        ''' <summary>Runs work on SQLite; its errors come back as Jet's, with the SQLite code.</summary>
        Function Run(Of T)(ByVal work As Func(Of T)) As T
            Try
                Return work()
            Catch ex As SqliteException
                Throw New OleDbException(ex.ErrorCode, ex.Message)
            End Try
        End Function

        Function Open(ByVal connection As SqliteConnection) As Boolean
            connection.Open()
            Return True
        End Function

        Function Translate(ByVal sql As String, ByVal connection As SqliteConnection) As String
            Dim index As Match = CreateIndex.Match(sql)
            If index.Success Then Return IndexSql(index, connection)
            ' #yyyy/m/d# date literals; dates are stored as yyyy-MM-dd text.
            sql = Regex.Replace(sql, "#(\d{4})/(\d{1,2})/(\d{1,2})#", Function(d) "'" & d.Groups(1).Value & "-" & d.Groups(2).Value.PadLeft(2, "0"c) & "-" & d.Groups(3).Value.PadLeft(2, "0"c) & "'")
            sql = Regex.Replace(sql, "\bDELETE\s+\*\s+FROM\b", "DELETE FROM", RegexOptions.IgnoreCase)
            Return Regex.Replace(sql, "\bISNULL\s*\(([^()]*)\)", "(($1) IS NULL)", RegexOptions.IgnoreCase)
        End Function

        ''' <summary>
        ''' Jet scopes index names to their table, so SQLite's name is table.name. WITH PRIMARY makes
        ''' a unique index that stands for the key; Jet answers 3283 when the table has one already,
        ''' and 3375 when the table has an index of that name. WITH IGNORE NULL changes no result.
        ''' </summary>
        Private Function IndexSql(ByVal index As Match, ByVal connection As SqliteConnection) As String
            Dim table As String = index.Groups(3).Value.Trim("["c, "]"c)
            Dim name As String = table & "." & index.Groups(2).Value.Trim("["c, "]"c)
            Dim isPrimary As Boolean = index.Groups(6).Value.Equals("PRIMARY", StringComparison.OrdinalIgnoreCase)
            Dim hasPrimary As Boolean = False
            Dim nameTaken As Boolean = False
            Using cmd As New SqliteCommand("SELECT name FROM sqlite_master WHERE type = ? AND tbl_name = ? COLLATE NOCASE", connection)
                cmd.Parameters.Add(New SqliteParameter() With {.Value = "index"})
                cmd.Parameters.Add(New SqliteParameter() With {.Value = table})
                Using names As SqliteDataReader = cmd.ExecuteReader()
                    While names.Read()
                        Dim existing As String = names.GetString(0)
                        hasPrimary = hasPrimary OrElse existing.EndsWith(Primary, StringComparison.OrdinalIgnoreCase)
                        nameTaken = nameTaken OrElse String.Equals(existing, name, StringComparison.OrdinalIgnoreCase) OrElse String.Equals(existing, name & Primary, StringComparison.OrdinalIgnoreCase)
                    End While
                End Using
                cmd.CommandText = "SELECT count(*) FROM pragma_table_info(?) WHERE pk > 0"
                cmd.Parameters.RemoveAt(0)
                hasPrimary = hasPrimary OrElse CLng(cmd.ExecuteScalar()) > 0
            End Using
            If isPrimary AndAlso hasPrimary Then
                Throw New OleDbException(3283, "Primary key already exists.")
            ElseIf nameTaken Then
                Throw New OleDbException(3375, "Table '" & table & "' already has an index named '" & index.Groups(2).Value.Trim("["c, "]"c) & "'.")
            End If
            Return "CREATE " & If(isPrimary, "UNIQUE ", index.Groups(1).Value) & "INDEX [" & name & If(isPrimary, Primary, "") & "] ON [" & table & "] " & index.Groups(4).Value
        End Function
    End Module

End Namespace
