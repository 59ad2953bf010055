Namespace Search
''' <summary>
''' Typed DataSet of "База данных9" with the product table that FormSearch and Form1 bind to.
''' </summary>
Public Class База_данных9DataSet
    Inherits DataSet

    Private ReadOnly tableтаблица_товара As DataTable

    Public Sub New()
        tableтаблица_товара = New DataTable("таблица товара")
        tableтаблица_товара.Columns.Add("Найменування товару", GetType(String))
        Tables.Add(tableтаблица_товара)
        ' Mono's ListBox does not sort the items of its DataSource (ListBox.Sorted), so the view does.
        DefaultViewManager.DataViewSettings(tableтаблица_товара).Sort = "[Найменування товару]"
    End Sub

    Public ReadOnly Property таблица_товара() As DataTable
        Get
            Return tableтаблица_товара
        End Get
    End Property

End Class
End Namespace

Namespace Search.База_данных9DataSetTableAdapters
''' <summary>
''' Reads "таблица товара" through the connection string My.Settings.База_данных9ConnectionString.
''' </summary>
Public Class таблица_товараTableAdapter

    Public Property ClearBeforeFill As Boolean = True

    Public Function Fill(ByVal dataTable As DataTable) As Integer
        If ClearBeforeFill Then
            dataTable.Clear()
        End If

        Using Connection As New OleDb.OleDbConnection(My.Settings.База_данных9ConnectionString)
            Connection.Open()
            Using Command As New OleDb.OleDbCommand("SELECT `Найменування товару` FROM `таблица товара`", Connection)
                Using Adapter As New OleDb.OleDbDataAdapter(Command)
                    Return Adapter.Fill(dataTable)
                End Using
            End Using
        End Using
    End Function

End Class
End Namespace
