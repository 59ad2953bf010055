' Builds a book search query from the name, author and series boxes, keeps its SQL text in
' Session("sqlstr"), and fills ResultGrid from it through DBController.BindDBGrd. Paging and
' sorting reuse the stored query rather than reading the boxes again, so they act on the last
' search even if the boxes were edited since. The sort expression lives in ViewState("sortexp")
' and goes with every bind. ViewBtn gathers an ID from each checked row and redirects to
' ViewList.aspx with them.
Imports System.Web.UI.WebControls

Namespace search

Public Class AdvSearch

	Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

	'This call is required by the Web Form Designer.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

	End Sub
	Protected WithEvents ResultGrid As System.Web.UI.WebControls.DataGrid
	Protected WithEvents txtBookName As System.Web.UI.WebControls.TextBox
	Protected WithEvents txtPubName As System.Web.UI.WebControls.TextBox
	Protected WithEvents txtISBN As System.Web.UI.WebControls.TextBox
	Protected WithEvents txtSeries As System.Web.UI.WebControls.TextBox
	Protected WithEvents txtSearchNO As System.Web.UI.WebControls.TextBox
	Protected WithEvents txtSubject As System.Web.UI.WebControls.TextBox
	Protected WithEvents txtPubDate As System.Web.UI.WebControls.TextBox
	Protected WithEvents LanguageList As System.Web.UI.WebControls.DropDownList
	Protected WithEvents StyleList As System.Web.UI.WebControls.DropDownList
	Protected WithEvents SearchBtn As System.Web.UI.WebControls.Button
	Protected WithEvents ResetBtn As System.Web.UI.WebControls.Button
	Protected WithEvents txtBookAuthor As System.Web.UI.WebControls.TextBox
	Protected WithEvents ViewBtn As System.Web.UI.WebControls.Button

	'NOTE: The following placeholder declaration is required by the Web Form Designer.
	'Do not delete or move it.
	Private designerPlaceholderDeclaration As System.Object

	Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
		'CODEGEN: This method call is required by the Web Form Designer
		'Do not modify it using the code editor.
		InitializeComponent()
	End Sub

#End Region

	Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
		If Not IsPostBack Then
			Dim BookCtrl As New BookController
			If Not Session("UserID") Is Nothing Then
			End If

		End If

	End Sub

	'#####################################################################

	'GRID的排序区域

	'绑定ResultGrid
	Private Sub BindGrid()
		Dim sqlstr As String
		Dim mydbc As DBController
		' Binds only once SearchBtn_Click has stored a query; before the first search the grid
		' keeps whatever it already shows.
		If Not (Session("sqlstr") Is Nothing) Then
			sqlstr = CType(Session("sqlstr"), String)
			mydbc = New DBController
			' Passing the stored sort expression keeps the column chosen last applied across page
			' changes and new searches.
			mydbc.BindDBGrd(sqlstr, ResultGrid, ViewState("sortexp"))
			Session("sqlstr") = sqlstr
		End If
	End Sub

	Private Sub SearchBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchBtn.Click
		Dim sqlstr As String

		' The "1=1" lets each filter be appended with a leading "and" whatever fields are filled;
		' with all three boxes empty every BookInfo row is returned. Example: name "C#" alone
		' gives "... where 1=1  and BookName like '%C#%' ".
		sqlstr = "select * from BookInfo where 1=1 "
        If Not txtBookName.Text.ToString.Trim = "" Then
            ' Doubling single quotes turns input such as O'Brien into O''Brien so it stays inside
            ' the quoted LIKE literal; the % on both sides makes it a substring match.
            sqlstr += " and BookName like '%" & txtBookName.Text.ToString.Trim.Replace("'", "''") & "%' "
        End If
		If Not txtBookAuthor.Text.ToString.Trim = "" Then
			sqlstr += " and BookAuthor like '%" & txtBookAuthor.Text.ToString.Trim.Replace("'", "''") & "%' "
		End If
		If Not txtSeries.Text.ToString.Trim = "" Then
			sqlstr += " and Series like '%" & txtSeries.Text.ToString.Trim.Replace("'", "''") & "%' "
		End If
		' Stored so later paging and sorting postbacks can rerun the same query.
		Session("sqlstr") = sqlstr
		' Back to the first page, since a new result may have fewer pages than the one shown.
		ResultGrid.CurrentPageIndex = 0
		BindGrid()
	End Sub

	''' <summary>
	''' Clears only the three search fields; the stored query, sort and grid stay as they were.
	''' </summary>
	Private Sub ResetBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ResetBtn.Click
		txtBookName.Text = ""
		txtBookAuthor.Text = ""
		txtSeries.Text = ""
	End Sub

	'换页
	Private Sub ResultGrid_PageIndexChanged(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridPageChangedEventArgs) Handles ResultGrid.PageIndexChanged
		' The page index must be set before rebinding so DataBind renders the requested page of
		' the refilled data.
		ResultGrid.CurrentPageIndex = e.NewPageIndex
		BindGrid()
	End Sub

	Private Sub ResultGrid_SortCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs) Handles ResultGrid.SortCommand
		Dim sqlstr As String
		Dim mydbc As DBController
		' Clicking a column sorts it ascending, clicking it again appends " desc". Example:
		' BookName gives "BookName", again gives "BookName desc", a third click compares "BookName
		' desc" with "BookName", finds them unequal and returns to "BookName".
		If ViewState("sortexp") Is Nothing Then
			ViewState("sortexp") = e.SortExpression.ToString
		Else
			If ViewState("sortexp") = e.SortExpression.ToString Then
				ViewState("sortexp") += " desc"
			Else
				ViewState("sortexp") = e.SortExpression.ToString
			End If
		End If
		' Rebinds directly rather than through BindGrid, keeping the current page index.
		If Not (Session("sqlstr") Is Nothing) Then
			sqlstr = CType(Session("sqlstr"), String)
			mydbc = New DBController
			mydbc.BindDBGrd(sqlstr, ResultGrid, ViewState("sortexp"))
		End If
	End Sub

	Private Sub ViewBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ViewBtn.Click
		Dim IDList As String = ""
		Dim i As Integer
		Dim mychck As CheckBox

		For i = 0 To ResultGrid.Items.Count - 1
			' Each grid row must hold a CheckBox with ID "ChckBox" for this lookup to return a
			' control.
			mychck = CType(ResultGrid.Items(i).FindControl("ChckBox"), CheckBox)
			If mychck.Checked Then
				If Not IDList = "" Then
					' IDs come from the fifth cell's text and are joined with underscores, e.g.
					' checked rows 12 and 57 give "12_57".
					IDList += "_" & ResultGrid.Items(i).Cells(4).Text
				Else
					IDList += ResultGrid.Items(i).Cells(4).Text
				End If
			End If
		Next
		' With nothing checked there is no redirect and the page simply renders again.
		If Not IDList = "" Then
			Response.Redirect("ViewList.aspx?IDList=" + IDList)
		End If
	End Sub

	'#####################################################################

End Class

End Namespace
