' Stand-in for System.Data.OleDb (Microsoft Access through the Jet/ACE OLE DB provider, which
' can't be had here; Mono's OleDbConnection throws NotImplementedException). The same classes,
' with only the members the project calls, run the SQL on an SQLite file through Mono.Data.Sqlite.
' Data Source names the file; Provider and the Jet password are read past. Before it runs, Jet SQL
' becomes SQLite SQL: a #m/d/yyyy# date literal becomes the text 'yyyy-mm-dd', a derived table
' [SELECT ...]. AS kk becomes (SELECT ...) AS kk.
Namespace System.Data.OleDb

    Public Class OleDbConnection
        Implements IDisposable

        Private _connectionString As String
        Friend Sqlite As Global.Mono.Data.Sqlite.SqliteConnection
        Friend Reader As OleDbDataReader

        Public Sub New()
        End Sub

        Public Sub New(ByVal connectionString As String)
            _connectionString = connectionString
        End Sub

        Public Property ConnectionString() As String
            Get
                Return _connectionString
            End Get
            Set(ByVal value As String)
                _connectionString = value
            End Set
        End Property

        Public ReadOnly Property State() As ConnectionState
            Get
                If Sqlite Is Nothing Then Return ConnectionState.Closed
                Return Sqlite.State
            End Get
        End Property

        ' A missing file fails to open, as with Jet.
        Public Sub Open()
            Dim jet As New Global.System.Data.Common.DbConnectionStringBuilder()
            jet.ConnectionString = _connectionString
            Dim builder As New Global.Mono.Data.Sqlite.SqliteConnectionStringBuilder()
            builder.DataSource = CStr(jet("Data Source"))
            builder.FailIfMissing = True
            Sqlite = New Global.Mono.Data.Sqlite.SqliteConnection(builder.ConnectionString)
            Sqlite.Open()
        End Sub

        Public Sub Close()
            If Reader IsNot Nothing Then Reader.Close()
            Reader = Nothing
            If Sqlite IsNot Nothing Then Sqlite.Close()
        End Sub

        Public Function CreateCommand() As OleDbCommand
            Return New OleDbCommand(Nothing, Me)
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            Close()
        End Sub
    End Class

    Public Class OleDbCommand
        Implements IDisposable

        Friend _connection As OleDbConnection
        Private _parameters As New OleDbParameterCollection()
        Private _commandType As CommandType = CommandType.Text

        Public Sub New(ByVal cmdText As String, ByVal connection As OleDbConnection)
            CommandText = cmdText
            _connection = connection
        End Sub

        Public Property CommandText() As String

        Public Property CommandType() As CommandType
            Get
                Return _commandType
            End Get
            Set(ByVal value As CommandType)
                _commandType = value
            End Set
        End Property

        Public ReadOnly Property Parameters() As OleDbParameterCollection
            Get
                Return _parameters
            End Get
        End Property

        Public Function ExecuteNonQuery() As Integer
            Using command As Global.Mono.Data.Sqlite.SqliteCommand = ToSqlite()
                Return command.ExecuteNonQuery()
            End Using
        End Function

        Public Function ExecuteReader(ByVal behavior As CommandBehavior) As OleDbDataReader
            _connection.Reader = New OleDbDataReader(ToSqlite().ExecuteReader(behavior))
            Return _connection.Reader
        End Function

        Public Function ExecuteScalar() As Object
            Using command As Global.Mono.Data.Sqlite.SqliteCommand = ToSqlite()
                Return command.ExecuteScalar()
            End Using
        End Function

        ''' <summary>
        ''' This Dispose does nothing, unlike the real class; each Execute method builds and
        ''' disposes its own SQLite command.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub

        ' A stored procedure is a saved query of the database: here a view of that name.
        Friend Function ToSqlite() As Global.Mono.Data.Sqlite.SqliteCommand
            Dim sql As String = CommandText
            If _commandType = CommandType.StoredProcedure Then sql = "SELECT * FROM [" & sql & "]"
            sql = Global.System.Text.RegularExpressions.Regex.Replace(sql, "#(\d{1,2})/(\d{1,2})/(\d{4})#",
                Function(m) String.Format("'{0}-{1:00}-{2:00}'", m.Groups(3).Value, CInt(m.Groups(1).Value), CInt(m.Groups(2).Value)))
            sql = Global.System.Text.RegularExpressions.Regex.Replace(sql, "\[(SELECT\b[^\]]*)\]\.",
                "($1)", Global.System.Text.RegularExpressions.RegexOptions.IgnoreCase)
            Dim command As New Global.Mono.Data.Sqlite.SqliteCommand(sql, _connection.Sqlite)
            ' Parameters are bound by name here, whereas the real OleDb provider binds them by
            ' position to ? markers and ignores their names.
            For Each parameter As OleDbParameter In _parameters
                command.Parameters.Add(New Global.Mono.Data.Sqlite.SqliteParameter(parameter.ParameterName, parameter.Value))
            Next
            Return command
        End Function
    End Class

    Public Class OleDbParameter
        Public Sub New(ByVal name As String, ByVal value As Object)
            ParameterName = name
            Me.Value = value
        End Sub

        Public Property ParameterName() As String
        Public Property Value() As Object
    End Class

    Public Class OleDbParameterCollection
        Inherits Global.System.Collections.Generic.List(Of OleDbParameter)

        Public Overloads Function Add(ByVal value As OleDbParameter) As OleDbParameter
            MyBase.Add(value)
            Return value
        End Function

        Public Function AddWithValue(ByVal parameterName As String, ByVal value As Object) As OleDbParameter
            Return Add(New OleDbParameter(parameterName, value))
        End Function
    End Class

    Public Class OleDbDataReader
        Implements IDisposable

        Private _reader As Global.Mono.Data.Sqlite.SqliteDataReader

        Friend Sub New(ByVal reader As Global.Mono.Data.Sqlite.SqliteDataReader)
            _reader = reader
        End Sub

        Public Function Read() As Boolean
            Return _reader.Read()
        End Function

        Default Public ReadOnly Property Item(ByVal name As String) As Object
            Get
                Return _reader(name)
            End Get
        End Property

        Public Sub Close()
            _reader.Close()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Close()
        End Sub
    End Class

    Public Class OleDbDataAdapter
        Implements IDisposable

        Private _command As OleDbCommand

        Public Sub New(ByVal selectCommand As OleDbCommand)
            _command = selectCommand
        End Sub

        Public Function Fill(ByVal dataSet As DataSet, ByVal srcTable As String) As Integer
            Using adapter As New Global.Mono.Data.Sqlite.SqliteDataAdapter(_command.ToSqlite())
                Return adapter.Fill(dataSet, srcTable)
            End Using
        End Function

        Public Function Fill(ByVal dataTable As DataTable) As Integer
            Using adapter As New Global.Mono.Data.Sqlite.SqliteDataAdapter(_command.ToSqlite())
                Return adapter.Fill(dataTable)
            End Using
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

End Namespace
