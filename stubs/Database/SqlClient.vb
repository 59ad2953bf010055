' Stand-in for System.Data.SqlClient (Microsoft SQL Server, which can't be had here). The same
' classes, with only the members the project calls, run the SQL on an SQLite file through
' Mono.Data.Sqlite. Data Source names the file (|DataDirectory| is the web site's App_Data folder
' or its root); a missing file fails to open, as a missing database does.
Namespace System.Data.SqlClient

    Public Class SqlConnection

        Private _connectionString As String
        Friend Sqlite As Global.Mono.Data.Sqlite.SqliteConnection
        Friend Reader As SqlDataReader

        Public Sub New(ByVal connectionString As String)
            _connectionString = connectionString
        End Sub

        Public ReadOnly Property State() As ConnectionState
            Get
                If Sqlite Is Nothing Then Return ConnectionState.Closed
                Return Sqlite.State
            End Get
        End Property

        Public Sub Open()
            Dim sql As New Global.System.Data.Common.DbConnectionStringBuilder()
            sql.ConnectionString = _connectionString
            Dim builder As New Global.Mono.Data.Sqlite.SqliteConnectionStringBuilder()
            builder.DataSource = CStr(sql("Data Source"))
            builder.FailIfMissing = True
            Sqlite = New Global.Mono.Data.Sqlite.SqliteConnection(builder.ConnectionString)
            Sqlite.Open()
        End Sub

        Public Sub Close()
            If Reader IsNot Nothing Then Reader.Close()
            Reader = Nothing
            If Sqlite IsNot Nothing Then Sqlite.Close()
        End Sub
    End Class

    Public Class SqlCommand
        Implements IDisposable

        Private _parameters As New Global.System.Collections.Generic.List(Of SqlParameter)()

        Public Sub New()
        End Sub

        Public Sub New(ByVal cmdText As String, ByVal connection As SqlConnection)
            CommandText = cmdText
            Me.Connection = connection
        End Sub

        Public Property Connection() As SqlConnection
        Public Property CommandText() As String

        Public ReadOnly Property Parameters() As Global.System.Collections.Generic.List(Of SqlParameter)
            Get
                Return _parameters
            End Get
        End Property

        Public Function ExecuteNonQuery() As Integer
            Using command As Global.Mono.Data.Sqlite.SqliteCommand = ToSqlite()
                Return command.ExecuteNonQuery()
            End Using
        End Function

        Public Function ExecuteReader() As SqlDataReader
            Connection.Reader = New SqlDataReader(ToSqlite().ExecuteReader())
            Return Connection.Reader
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub

        Friend Function ToSqlite() As Global.Mono.Data.Sqlite.SqliteCommand
            Dim command As New Global.Mono.Data.Sqlite.SqliteCommand(CommandText, Connection.Sqlite)
            For Each parameter As SqlParameter In _parameters
                command.Parameters.Add(New Global.Mono.Data.Sqlite.SqliteParameter(parameter.ParameterName, parameter.Value))
            Next
            Return command
        End Function
    End Class

    Public Class SqlParameter
        Public Sub New(ByVal parameterName As String, ByVal value As Object)
            Me.ParameterName = parameterName
            Me.Value = value
        End Sub

        Public Property ParameterName() As String
        Public Property Value() As Object
    End Class

    Public Class SqlDataReader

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

        Friend Sub Close()
            _reader.Close()
        End Sub
    End Class

    Public Class SqlDataAdapter

        Private _command As SqlCommand

        Public Sub New(ByVal selectCommandText As String, ByVal selectConnection As SqlConnection)
            _command = New SqlCommand(selectCommandText, selectConnection)
        End Sub

        Public Sub New(ByVal selectCommand As SqlCommand)
            _command = selectCommand
        End Sub

        Public Function Fill(ByVal dataSet As DataSet) As Integer
            Using adapter As New Global.Mono.Data.Sqlite.SqliteDataAdapter(_command.ToSqlite())
                Return adapter.Fill(dataSet)
            End Using
        End Function
    End Class

End Namespace
