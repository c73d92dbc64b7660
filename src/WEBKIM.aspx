<%@ Page Language="C#" AutoEventWireup="false" Inherits="WEBJWGL20.WEBKIM" %>
<!DOCTYPE html>
<html>
<head><meta charset="utf-8" /><title>科目设置</title></head>
<body>
<form id="Form1" runat="server">
<h2><asp:Label ID="Label1" runat="server" Text="科目设置" /></h2>
<p><asp:Label ID="Label2" runat="server" Text="科目列表" /></p>
<asp:ListBox ID="ListBox1" runat="server" Rows="10" AutoPostBack="True" />
<p><asp:Label ID="Label3" runat="server" Text="科目" /> <asp:TextBox ID="TextBox1" runat="server" /></p>
<p><asp:Button ID="Button1" runat="server" Text="添加" />
<asp:Button ID="Button2" runat="server" Text="删除" />
<asp:LinkButton ID="LinkButton1" runat="server" Text="返回" /></p>
<p><asp:Label ID="Label4" runat="server" /></p>
</form>
</body>
</html>
