<%@ Page Language="C#" AutoEventWireup="false" Inherits="WEBJWGL20.JWGLADDJUS" %>
<!DOCTYPE html>
<html>
<head><meta charset="utf-8" /><title>注册</title></head>
<body>
<form id="Form1" runat="server">
<h2><asp:Label ID="Label1" runat="server" Text="软件注册" /></h2>
<p><asp:Label ID="Label2" runat="server" /></p>
<p><asp:Label ID="Label3" runat="server" Text="请把机器码告诉软件供应商,取得注册码。" /></p>
<p><asp:Label ID="Label4" runat="server" Text="注册码" />
<asp:TextBox ID="TextBox1" runat="server" /></p>
<p><asp:Button ID="Button1" runat="server" Text="注册" />
<asp:Button ID="Button2" runat="server" Text="返回" /></p>
<p><asp:Label ID="Label5" runat="server" /></p>
</form>
</body>
</html>
