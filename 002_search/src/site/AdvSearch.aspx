<%@ Page Language="C#" AutoEventWireup="false" Inherits="search.AdvSearch" %>
<html>
<head><title>AdvSearch</title></head>
<body>
<form runat="server">
	<p>BookName <asp:TextBox id="txtBookName" runat="server" /></p>
	<p>BookAuthor <asp:TextBox id="txtBookAuthor" runat="server" /></p>
	<p>Series <asp:TextBox id="txtSeries" runat="server" /></p>
	<p>
		<asp:Button id="SearchBtn" runat="server" Text="Search" />
		<asp:Button id="ResetBtn" runat="server" Text="Reset" />
		<asp:Button id="ViewBtn" runat="server" Text="View" />
	</p>
	<asp:DataGrid id="ResultGrid" runat="server" AutoGenerateColumns="False" AllowPaging="True" AllowSorting="True" PageSize="10">
		<Columns>
			<asp:TemplateColumn>
				<ItemTemplate><asp:CheckBox id="ChckBox" runat="server" /></ItemTemplate>
			</asp:TemplateColumn>
			<asp:BoundColumn DataField="BookName" HeaderText="BookName" SortExpression="BookName" />
			<asp:BoundColumn DataField="BookAuthor" HeaderText="BookAuthor" SortExpression="BookAuthor" />
			<asp:BoundColumn DataField="Series" HeaderText="Series" SortExpression="Series" />
			<asp:BoundColumn DataField="BookID" HeaderText="BookID" SortExpression="BookID" />
		</Columns>
	</asp:DataGrid>
</form>
</body>
</html>
