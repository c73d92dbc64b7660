<%@ Page Language="C#" AutoEventWireup="false" Inherits="WEBJWGL20.serveredit" %>
<!DOCTYPE html>
<html>
<head><meta charset="utf-8" /><title>SQL服务器设置</title></head>
<body>
<form id="Form1" runat="server">
<h2><asp:Label ID="Label1" runat="server" Text="SQL服务器设置" /></h2>
<p><asp:Label ID="Label8" runat="server" Text="SQL服务器" /> <asp:TextBox ID="TextBox7" runat="server" /></p>
<p><asp:Label ID="Label4" runat="server" Text="数据库" /> <asp:TextBox ID="TextBox3" runat="server" /></p>
<p><asp:Label ID="Label5" runat="server" Text="用户" /> <asp:TextBox ID="TextBox4" runat="server" /></p>
<p><asp:Label ID="Label6" runat="server" Text="密码" /> <asp:TextBox ID="TextBox5" runat="server" /></p>
<p><asp:Label ID="Label7" runat="server" Text="端口" /> <asp:TextBox ID="TextBox6" runat="server" /></p>
<p><asp:Button ID="Button3" runat="server" Text="读取" />
<asp:Button ID="Button1" runat="server" Text="保存" /></p>
<p><a href="MYMAIN.aspx">返回</a></p>
</form>
</body>
</html>
