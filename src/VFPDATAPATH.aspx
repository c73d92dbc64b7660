<%@ Page Language="C#" AutoEventWireup="false" Inherits="WEBJWGL20.VFPDATAPATH" %>
<!DOCTYPE html>
<html>
<head><meta charset="utf-8" /><title>VFP数据库路径</title></head>
<body>
<form id="Form1" runat="server">
<h2><asp:Label ID="Label1" runat="server" Text="VFP教务管理数据库路径" /></h2>
<p><asp:Label ID="Label2" runat="server" Text="路径" /> <asp:TextBox ID="TextBox1" runat="server" /></p>
<p><asp:Label ID="Label3" runat="server" Text="VFP数据库所在目录" /></p>
<p><asp:Button ID="Button2" runat="server" Text="读取" />
<asp:Button ID="Button1" runat="server" Text="保存" /></p>
<p><a href="MYMAIN.aspx">返回</a></p>
</form>
</body>
</html>
