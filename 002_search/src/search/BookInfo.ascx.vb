Imports System.Data.SqlClient
Namespace search

Public Class BookInfo
	Inherits System.Web.UI.UserControl

#Region " Web Form Designer Generated Code "

	'This call is required by the Web Form Designer.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

	End Sub
	Protected WithEvents lbBookName As System.Web.UI.WebControls.Label
	Protected WithEvents lbBookAuthor As System.Web.UI.WebControls.Label
	Protected WithEvents lbPubName As System.Web.UI.WebControls.Label
	Protected WithEvents lbBarCode As System.Web.UI.WebControls.Label
	Protected WithEvents lbISBN As System.Web.UI.WebControls.Label
	Protected WithEvents lbSearchNO As System.Web.UI.WebControls.Label
	Protected WithEvents lbSeries As System.Web.UI.WebControls.Label
	Protected WithEvents lbPubDate As System.Web.UI.WebControls.Label
	Protected WithEvents lbPrice As System.Web.UI.WebControls.Label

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
		'Put user code to initialize the page here

	End Sub

	'绑定信息显示
	Public Sub BindBookInfo(ByVal BookID As String)
		Dim mydbc As DBController
		Dim dreader As SqlDataReader
		mydbc = New DBController
		Try
			dreader = mydbc.ExecReaderSql("select * from BookInfo where BookID=" & CLng(BookID))
			If dreader.Read Then
				lbBookName.Text = dreader("BookName")
				lbBookAuthor.Text = dreader("BookAuthor")
				lbPubName.Text = dreader("content")
				lbSeries.Text = dreader("Series")
			End If
		Finally
			mydbc.Close()
		End Try
	End Sub

End Class

End Namespace
