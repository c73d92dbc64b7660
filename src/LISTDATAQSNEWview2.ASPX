<%@ Page Language="C#" AutoEventWireup="false" Inherits="WEBJWGL20.listdataQSnewview2" %>
<!DOCTYPE html>
<html>
<head><meta charset="utf-8" /><title>考试成绩比较表</title></head>
<body>
<form id="Form1" runat="server">
<h2><asp:Label ID="Label1" runat="server" /></h2>
<p>排序 <asp:RadioButtonList ID="RadioButtonList1" runat="server" AutoPostBack="True" RepeatDirection="Horizontal" RepeatLayout="Flow">
<asp:ListItem Selected="True">学号</asp:ListItem><asp:ListItem>级名次比较</asp:ListItem><asp:ListItem>总分</asp:ListItem>
</asp:RadioButtonList></p>
<p><asp:LinkButton ID="LinkButton1" runat="server" Text="首页" />
<asp:LinkButton ID="LinkButton2" runat="server" Text="上页" />
<asp:LinkButton ID="LinkButton3" runat="server" Text="下页" />
<asp:LinkButton ID="LinkButton4" runat="server" Text="尾页" />
<asp:Label ID="Label2" runat="server" Text="每页行数" /> <asp:TextBox ID="TextBox1" runat="server" />
<asp:Label ID="Label3" runat="server" /></p>
<asp:DataGrid ID="DataGrid1" runat="server" AutoGenerateColumns="True" />
<p><asp:LinkButton ID="LinkButton5" runat="server" Text="返回" /></p>
</form>
</body>
</html>
