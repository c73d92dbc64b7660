<%@ Page Language="C#" AutoEventWireup="false" Inherits="WEBJWGL20.mydeyepy" %>
<!DOCTYPE html>
<html>
<head><meta charset="utf-8" /><title>德育管理</title></head>
<body>
<form id="Form1" runat="server">
<h2><asp:Label ID="Label1" runat="server" Text="学生德育管理" /></h2>
<p><asp:Label ID="Label2" runat="server" Text="学年度" />
<asp:DropDownList ID="DropDownList3" runat="server" /></p>
<p><asp:Label ID="Label3" runat="server" Text="年级" />
<asp:DropDownList ID="DropDownList1" runat="server" /></p>
<p><asp:Label ID="Label4" runat="server" Text="班级" />
<asp:DropDownList ID="DropDownList2" runat="server" /></p>
<p><asp:Label ID="Label5" runat="server" Text="学期" />
<asp:DropDownList ID="DropDownList4" runat="server">
<asp:ListItem>第一学期</asp:ListItem>
<asp:ListItem>第二学期</asp:ListItem>
</asp:DropDownList></p>
<p><asp:Button ID="BUTTON1" runat="server" Text="德育与评语" />
<asp:Button ID="Button2" runat="server" Text="奖励与处分" />
<asp:Button ID="Button4" runat="server" Text="刷新" />
<asp:Button ID="Button3" runat="server" Text="返回" /></p>
</form>
</body>
</html>
