' Stand-in for System.Data.SqlClient (Microsoft SQL Server, which can't be had here). The same
' classes, with only the members the project calls, are the OleDb stand-in's (OleDb.vb) under the
' SQL Server names: they run the SQL on an SQLite file through Mono.Data.Sqlite. Data Source names
' the file (|DataDirectory| is the web site's App_Data folder or its root); a missing file fails to
' open, as a missing database does.
Namespace System.Data.SqlClient

    Public Class SqlConnection
        Inherits Global.System.Data.OleDb.OleDbConnection

        Public Sub New(ByVal connectionString As String)
            MyBase.New(connectionString)
        End Sub
    End Class

    Public Class SqlCommand
        Inherits Global.System.Data.OleDb.OleDbCommand

        Public Sub New()
            MyBase.New(Nothing, Nothing)
        End Sub

        Public Sub New(ByVal cmdText As String, ByVal connection As SqlConnection)
            MyBase.New(cmdText, connection)
        End Sub

        Public Property Connection() As SqlConnection
            Get
                Return CType(_connection, SqlConnection)
            End Get
            Set(ByVal value As SqlConnection)
                _connection = value
            End Set
        End Property

        Public Overloads Function ExecuteReader() As SqlDataReader
            _connection.Reader = New SqlDataReader(ToSqlite().ExecuteReader())
            Return CType(_connection.Reader, SqlDataReader)
        End Function
    End Class

    Public Class SqlParameter
        Inherits Global.System.Data.OleDb.OleDbParameter

        Public Sub New(ByVal parameterName As String, ByVal value As Object)
            MyBase.New(parameterName, value)
        End Sub
    End Class

    Public Class SqlDataReader
        Inherits Global.System.Data.OleDb.OleDbDataReader

        Friend Sub New(ByVal reader As Global.Mono.Data.Sqlite.SqliteDataReader)
            MyBase.New(reader)
        End Sub
    End Class

    Public Class SqlDataAdapter
        Inherits Global.System.Data.OleDb.OleDbDataAdapter

        Public Sub New(ByVal selectCommandText As String, ByVal selectConnection As SqlConnection)
            MyBase.New(New SqlCommand(selectCommandText, selectConnection))
        End Sub

        Public Sub New(ByVal selectCommand As SqlCommand)
            MyBase.New(selectCommand)
        End Sub

        Public Overloads Function Fill(ByVal dataSet As DataSet) As Integer
            Return Fill(dataSet, "Table")
        End Function
    End Class

End Namespace
