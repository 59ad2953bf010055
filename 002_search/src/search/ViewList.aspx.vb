Namespace search

Public Class ViewList

	Inherits System.Web.UI.Page

#Region " Web Form Designer Generated Code "

	'This call is required by the Web Form Designer.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

	End Sub
	Protected WithEvents BookList As System.Web.UI.WebControls.PlaceHolder

	'NOTE: The following placeholder declaration is required by the Web Form Designer.
	'Do not delete or move it.
	Private designerPlaceholderDeclaration As System.Object

	Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
		'CODEGEN: This method call is required by the Web Form Designer
		'Do not modify it using the code editor.
		InitializeComponent()
	End Sub

#End Region

	'每本选中的书显示一个BookInfo
	Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
		Dim BookID As String
		Dim myBookInfo As BookInfo

		If Not Request.QueryString("IDList") Is Nothing Then
			For Each BookID In Request.QueryString("IDList").Split("_"c)
				myBookInfo = CType(LoadControl("BookInfo.ascx"), BookInfo)
				BookList.Controls.Add(myBookInfo)
				myBookInfo.BindBookInfo(BookID)
			Next
		End If
	End Sub

End Class

End Namespace
