<%@ Page Language="C#" AutoEventWireup="false" Inherits="WEBJWGL20.indexweb" %>
<!DOCTYPE html>
<html>
<head><meta charset="utf-8" /><title>学生信息平台登陆</title></head>
<body>
<form id="Form1" runat="server">
<h2><asp:Label ID="Label1" runat="server" /></h2>
<p><asp:Label ID="Label2" runat="server" Text="用户名" />
<asp:DropDownList ID="DropDownList1" runat="server" /></p>
<p><asp:Label ID="Label3" runat="server" Text="密码" />
<asp:TextBox ID="TextBox2" runat="server" TextMode="Password" /></p>
<p><asp:Button ID="Button1" runat="server" Text="登陆" />
<asp:Button ID="Button2" runat="server" Text="清除" /></p>
<h3><asp:Label ID="Label9" runat="server" Text="学生查询" /></h3>
<p><asp:Label ID="Label10" runat="server" Text="姓名" />
<asp:TextBox ID="TextBox1" runat="server" />
<asp:Label ID="Label11" runat="server" Text="学号" />
<asp:TextBox ID="TextBox8" runat="server" /></p>
<asp:RadioButtonList ID="RadioButtonList1" runat="server" RepeatDirection="Horizontal">
<asp:ListItem Selected="True">在校生</asp:ListItem>
<asp:ListItem>毕业生</asp:ListItem>
</asp:RadioButtonList>
<p><asp:Button ID="Button4" runat="server" Text="查询" />
<asp:Button ID="Button5" runat="server" Text="清除" /></p>
<p><asp:Label ID="Label14" runat="server" /></p>
<p><asp:Label ID="Label12" runat="server" Text="在线" /> <asp:Label ID="Label15" runat="server" />
<asp:Label ID="Label13" runat="server" Text="你是第" /> <asp:Label ID="Label16" runat="server" /></p>
<div style="display:none">
<asp:Label ID="Label4" runat="server" Text="SQL服务器" /><asp:TextBox ID="TextBox3" runat="server" />
<asp:Label ID="Label5" runat="server" Text="数据库" /><asp:TextBox ID="TextBox4" runat="server" />
<asp:Label ID="Label6" runat="server" Text="用户" /><asp:TextBox ID="TextBox5" runat="server" />
<asp:Label ID="Label7" runat="server" Text="密码" /><asp:TextBox ID="TextBox6" runat="server" />
<asp:Label ID="Label8" runat="server" Text="端口" /><asp:TextBox ID="TextBox7" runat="server" />
<asp:Button ID="Button3" runat="server" Text="保存" />
</div>
</form>
</body>
</html>
