<%@ Control Language="C#" AutoEventWireup="false" Inherits="search.BookInfo" %>
<p>
	BookName: <asp:Label id="lbBookName" runat="server" /><br />
	BookAuthor: <asp:Label id="lbBookAuthor" runat="server" /><br />
	Content: <asp:Label id="lbPubName" runat="server" /><br />
	Series: <asp:Label id="lbSeries" runat="server" />
</p>
