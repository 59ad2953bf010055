' Wraps one SqlConnection built from the ConnectionString app setting, together with a DataSet,
' adapter and command held in fields that every method overwrites. The bind methods open the
' connection if closed, Fill a new DataSet, bind the first table's default view to the given
' control and close again. Because state sits in shared fields, an instance serves one caller at a
' time; the search page creates a fresh one for each bind.
Imports Microsoft.VisualBasic
Imports System.Data.SqlClient
Imports System.Web.UI
Imports System.web.UI.WebControls

Namespace search

	Public Class DBController
		''' <summary>
		''' Read when each instance is built; a missing key makes ToString throw.
		''' </summary>
		Dim connectingstring As String = System.Configuration.ConfigurationSettings.AppSettings("ConnectionString").ToString.Trim
		Dim myConn As SqlConnection = New SqlConnection(connectingstring)
		Dim ds As DataSet
		Dim myAdapter As SqlDataAdapter
		Dim myCmd As SqlCommand

		Public Sub New()
		End Sub

		Public Sub Open()
			myConn.Open()
		End Sub

		Public Sub Close()
			myConn.Close()
		End Sub

		''' <summary>
		''' Returns Nothing until Fill or CheckUserberInfo has run, otherwise the last result.
		''' </summary>
		Public Function GetDS() As DataSet
			Return ds
		End Function

		''' <summary>
		''' A new DataSet replaces the previous one on every call; the adapter opens a closed
		''' connection itself and leaves an open one open.
		''' </summary>
		Public Sub Fill(ByVal sqlstr As String)
			myAdapter = New SqlDataAdapter(sqlstr, myConn)
			ds = New DataSet
			myAdapter.Fill(ds)
		End Sub

		Public Sub ExecNonSql(ByVal sqlstr As String)
			If (myConn.State = ConnectionState.Closed) Then
				myConn.Open()
			End If
			myCmd = New SqlCommand(sqlstr, myConn)
			' Finally disposes the command and closes the connection even when the statement
			' throws.
			Try
				myCmd.ExecuteNonQuery()
			Finally
				myCmd.Dispose()
				Close()
			End Try
		End Sub

		Public Function ExecReaderSql(ByVal sqlstr As String) As SqlDataReader
			Dim dreader As SqlDataReader
			If (myConn.State = ConnectionState.Closed) Then
				myConn.Open()
			End If
			myCmd = New SqlCommand(sqlstr, myConn)

			' The reader depends on the connection staying open, so the caller must close the
			' reader and then call Close.
			dreader = myCmd.ExecuteReader()
			myCmd.Dispose()

			Return dreader
		End Function


		 '绑定DBGrid
		Public Sub BindDBGrd(ByVal sqlstr As String, ByVal myDBGrd As System.web.UI.WebControls.DataGrid)
			If (myConn.State = ConnectionState.Closed) Then
				myConn.Open()
			End If
			Fill(sqlstr)

			myDBGrd.DataSource = ds.Tables(0).DefaultView
			myDBGrd.DataBind()

			Me.Close()
		End Sub

		 '绑定DBGrid
		Public Sub BindDBGrd(ByVal sqlstr As String, ByVal myDBGrd As System.web.UI.WebControls.DataGrid, ByVal SortExp As Object)
			Dim DvMain As DataView

			If (myConn.State = ConnectionState.Closed) Then
				myConn.Open()
			End If
			Fill(sqlstr)

			DvMain = ds.Tables(0).DefaultView
			' Sorting happens in the DataView, not in SQL, so an expression like "BookName desc"
			' must name a column of the result.
			DvMain.Sort = SortExp
			myDBGrd.DataSource = DvMain
			myDBGrd.DataBind()

			Me.Close()
		End Sub

		'绑定ListBox
		Public Sub BindListBox(ByVal sqlstr As String, ByVal myListBox As System.web.UI.WebControls.ListBox)
			Dim DvMain As DataView
			If (myConn.State = ConnectionState.Closed) Then
				myConn.Open()
			End If
			Fill(sqlstr)
			DvMain = ds.Tables(0).DefaultView
			myListBox.DataSource = DvMain
			myListBox.DataBind()

			Me.Close()
		End Sub

		'绑定DrpDownList
		Public Sub BindDrpDownList(ByVal sqlstr As String, ByVal DrpDownList As DropDownList)
			If (myConn.State = ConnectionState.Closed) Then
				myConn.Open()
			End If

			Fill(sqlstr)
			DrpDownList.DataSource = ds.Tables(0).DefaultView
			DrpDownList.DataBind()

			Me.Close()
		End Sub

		'检查用户ID及密码
		Public Function CheckUserberInfo(ByVal Userstr As String, ByVal Pwdstr As String) As Integer
			If (myConn.State = ConnectionState.Closed) Then
				myConn.Open()
			End If

			Dim sqlstr As String
			myCmd = New SqlCommand
			myCmd.Connection = myConn
			' An empty password matches only rows whose Pass is NULL; otherwise Pass must equal
			' the given value. The user ID is trimmed but the password is not.
			If Pwdstr = "" Then
				sqlstr = "select * from UserInfo where UserID=@UserID and Pass is null"
			Else
				sqlstr = "select * from UserInfo where UserID=@UserID and Pass=@Pass"
				myCmd.Parameters.Add(New SqlParameter("@Pass", Pwdstr))
			End If
			myCmd.CommandText = sqlstr
			myCmd.Parameters.Add(New SqlParameter("@UserID", Userstr.Trim))
			myAdapter = New SqlDataAdapter(myCmd)
			ds = New DataSet
			Try
				myAdapter.Fill(ds)
			Finally
				Me.Close()
			End Try
			' Returns -1 when no row matches and 1 when one or more do.
			If ds.Tables(0).Rows.Count = 0 Then
				Me.Close()
				Return -1
			Else
				ds.Clear()
				Me.Close()
				Return 1
			End If
		End Function

		'查询得到的行数
		Public Function GetRowsNum(ByVal sqlstr As String) As Integer
			If (myConn.State = ConnectionState.Closed) Then
				myConn.Open()
			End If

			' Counts by loading the whole result into memory.
			Me.Fill(sqlstr)
			Me.Close()
			Return ds.Tables(0).Rows.Count
		End Function

	End Class

End Namespace
