<%@ Page Language="C#" AutoEventWireup="false" Inherits="WEBJWGL20.WebForm11" %>
<!DOCTYPE html>
<html>
<head><meta charset="utf-8" /><title>学校信息</title></head>
<body>
<form id="Form1" runat="server">
<h2><asp:Label ID="Label8" runat="server" Text="学校信息" /></h2>
<p><asp:Label ID="Label1" runat="server" Text="学校代码" /> <asp:TextBox ID="TextBox1" runat="server" /></p>
<p><asp:Label ID="Label2" runat="server" Text="学校名称" /> <asp:TextBox ID="TextBox2" runat="server" /></p>
<p><asp:Label ID="Label3" runat="server" Text="学校性质" /> <asp:TextBox ID="TextBox3" runat="server" /></p>
<p><asp:Label ID="Label4" runat="server" Text="学校等级" /> <asp:TextBox ID="TextBox4" runat="server" /></p>
<p><asp:Label ID="Label5" runat="server" Text="学校地址" /> <asp:TextBox ID="TextBox5" runat="server" /></p>
<p><asp:Label ID="Label6" runat="server" Text="学校网址" /> <asp:TextBox ID="TextBox6" runat="server" /></p>
<p><asp:Label ID="Label7" runat="server" Text="电子邮箱" /> <asp:TextBox ID="TextBox7" runat="server" /></p>
<p><asp:Button ID="Button1" runat="server" Text="添加" />
<asp:Button ID="Button2" runat="server" Text="更新" />
<asp:Button ID="Button3" runat="server" Text="返回" /></p>
</form>
</body>
</html>
