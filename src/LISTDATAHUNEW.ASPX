<%@ Page Language="C#" AutoEventWireup="false" Inherits="WEBJWGL20.PISFLIST" %>
<!DOCTYPE html>
<html>
<head><meta charset="utf-8" /><title>学生学籍名单</title></head>
<body>
<form id="Form1" runat="server">
<h2><asp:Label ID="Label1" runat="server" /></h2>
<p><asp:Label ID="Label2" runat="server" Text="每页人数" /> <asp:TextBox ID="TextBox1" runat="server" Columns="4" />
<asp:Label ID="Label4" runat="server" Text="单元格间距" /> <asp:TextBox ID="TextBox2" runat="server" Columns="4" /></p>
<p><asp:LinkButton ID="LinkButton1" runat="server" Text="首页" />
<asp:LinkButton ID="LinkButton2" runat="server" Text="上一页" />
<asp:LinkButton ID="LinkButton3" runat="server" Text="下一页" />
<asp:LinkButton ID="LinkButton4" runat="server" Text="末页" />
<asp:LinkButton ID="LinkButton5" runat="server" Text="返回" />
<asp:Label ID="Label3" runat="server" /></p>
<asp:DataGrid ID="DataGrid1" runat="server" AutoGenerateColumns="True" />
</form>
</body>
</html>
