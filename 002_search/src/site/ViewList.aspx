<%@ Page Language="C#" AutoEventWireup="false" Inherits="search.ViewList" %>
<html>
<head><title>ViewList</title></head>
<body>
<asp:PlaceHolder id="BookList" runat="server" />
</body>
</html>
