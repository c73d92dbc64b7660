<%@ Page Language="C#" AutoEventWireup="false" Inherits="WEBJWGL20.mydeyepy2" %>
<!DOCTYPE html>
<html>
<head><meta charset="utf-8" /><title>奖励与处分</title></head>
<body>
<form id="Form1" runat="server">
<h2><asp:Label ID="Label3" runat="server" /></h2>
<p><asp:Label ID="Label4" runat="server" Text="学生名单" /><br />
<asp:ListBox ID="ListBox2" runat="server" Rows="10" AutoPostBack="True" /></p>
<p><asp:Label ID="Label5" runat="server" Text="学号" /> <asp:TextBox ID="TextBox1" runat="server" />
<asp:Label ID="Label11" runat="server" Text="姓名" /> <asp:TextBox ID="TextBox6" runat="server" /></p>
<p><asp:Label ID="Label7" runat="server" Text="学期" /> <asp:TextBox ID="TextBox2" runat="server" />
<asp:Label ID="Label8" runat="server" Text="班别" /> <asp:TextBox ID="TextBox3" runat="server" />
<asp:Label ID="Label9" runat="server" Text="学年度" /> <asp:TextBox ID="TextBox4" runat="server" />
<asp:Label ID="Label10" runat="server" Text="日期" /> <asp:TextBox ID="TextBox5" runat="server" /></p>
<p><asp:RadioButtonList ID="RadioButtonList1" runat="server" RepeatDirection="Horizontal">
<asp:ListItem Value="T">奖</asp:ListItem>
<asp:ListItem Value="F">罚</asp:ListItem>
</asp:RadioButtonList></p>
<p><asp:Label ID="Label1" runat="server" Text="记录" /><br />
<asp:TextBox ID="TextBox7" runat="server" TextMode="MultiLine" Rows="5" Columns="60" /></p>
<p><asp:Button ID="ADD_PI" runat="server" Text="增加" />
<asp:Button ID="EDIT_PI" runat="server" Text="编辑" />
<asp:Button ID="SAVE_PI" runat="server" Text="保存" />
<asp:Button ID="CLEA_PI" runat="server" Text="清除" />
<asp:Button ID="DEL_PI" runat="server" Text="删除" /></p>
<asp:DataGrid ID="DataGrid1" runat="server" AutoGenerateColumns="True">
<Columns><asp:ButtonColumn CommandName="Select" Text="选择" /></Columns>
</asp:DataGrid>
<p><asp:LinkButton ID="LinkButton8" runat="server" Text="返回" /></p>
</form>
</body>
</html>
