<%@ Page Language="C#" AutoEventWireup="false" Inherits="WEBJWGL20.WEBQS1" %>
<!DOCTYPE html>
<html>
<head><meta charset="utf-8" /><title>成绩录入</title></head>
<body>
<form id="Form1" runat="server">
<h2><asp:Label ID="Label1" runat="server" /></h2>
<asp:DataGrid ID="DataGrid1" runat="server" AutoGenerateColumns="True">
<Columns><asp:EditCommandColumn EditText="编辑" UpdateText="更新" CancelText="取消" /></Columns>
</asp:DataGrid>
<p><asp:Button ID="Button2" runat="server" Text="首页" />
<asp:Button ID="Button3" runat="server" Text="上页" />
<asp:Button ID="Button4" runat="server" Text="下页" />
<asp:Button ID="Button5" runat="server" Text="尾页" />
<asp:Label ID="Label2" runat="server" Text="每页行数" /> <asp:TextBox ID="TextBox1" runat="server" />
<asp:Label ID="Label3" runat="server" /></p>
<p><asp:Button ID="Button1" runat="server" Text="返回" /></p>
</form>
</body>
</html>
