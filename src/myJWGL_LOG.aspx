<%@ Page Language="C#" AutoEventWireup="false" Inherits="WEBJWGL20.myJWGL_LOG" %>
<!DOCTYPE html>
<html>
<head><meta charset="utf-8" /><title>用户管理</title></head>
<body>
<form id="Form1" runat="server">
<h2><asp:Label ID="Label5" runat="server" Text="用户管理" /></h2>
<asp:DataGrid ID="DataGrid1" runat="server" AutoGenerateColumns="False">
<Columns>
<asp:ButtonColumn CommandName="Select" Text="选择" />
<asp:BoundColumn DataField="用户名" HeaderText="用户名" />
<asp:BoundColumn DataField="使用权限" HeaderText="使用权限" />
</Columns>
</asp:DataGrid>
<p><asp:Label ID="Label9" runat="server" Text="用户名" /> <asp:TextBox ID="TextBox1" runat="server" /></p>
<p><asp:Label ID="Label3" runat="server" Text="密码" /> <asp:TextBox ID="TextBox2" runat="server" /></p>
<asp:RadioButtonList ID="RadioButtonList1" runat="server" RepeatDirection="Horizontal">
<asp:ListItem Value="T">有权限</asp:ListItem>
<asp:ListItem Value="F">无权限</asp:ListItem>
</asp:RadioButtonList>
<p><asp:Button ID="ADD_PI" runat="server" Text="添加" />
<asp:Button ID="EDIT_PI" runat="server" Text="修改" />
<asp:Button ID="SAVE_PI" runat="server" Text="保存" Enabled="False" />
<asp:Button ID="DEL_PI" runat="server" Text="删除" />
<asp:Button ID="CLEA_PI" runat="server" Text="取消" Enabled="False" />
<asp:LinkButton ID="LinkButton8" runat="server" Text="返回" /></p>
<p><asp:Label ID="Label1" runat="server" /></p>
</form>
</body>
</html>
