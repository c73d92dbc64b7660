<%@ Page Language="C#" AutoEventWireup="false" Inherits="WEBJWGL20.mydeyepy1" %>
<!DOCTYPE html>
<html>
<head><meta charset="utf-8" /><title>德育与评语</title></head>
<body>
<form id="Form1" runat="server">
<h2><asp:Label ID="Label3" runat="server" /></h2>
<p><asp:Label ID="Label4" runat="server" Text="学生名单" /><br />
<asp:ListBox ID="ListBox2" runat="server" Rows="10" AutoPostBack="True" /></p>
<p><asp:Label ID="Label5" runat="server" Text="德育量化" /> <asp:TextBox ID="TextBox1" runat="server" />
<asp:Label ID="Label6" runat="server" Text="请假" /> <asp:TextBox ID="TextBox2" runat="server" />
<asp:Label ID="Label7" runat="server" Text="早退" /> <asp:TextBox ID="TextBox3" runat="server" /></p>
<p><asp:Label ID="Label8" runat="server" Text="旷课" /> <asp:TextBox ID="TextBox4" runat="server" />
<asp:Label ID="Label9" runat="server" Text="迟到" /> <asp:TextBox ID="TextBox5" runat="server" />
<asp:Label ID="Label10" runat="server" Text="班主任" /> <asp:TextBox ID="TextBox6" runat="server" /></p>
<p><asp:Label ID="Label1" runat="server" Text="德育考核" />
<asp:DropDownList ID="DropDownList1" runat="server">
<asp:ListItem>优</asp:ListItem>
<asp:ListItem>良</asp:ListItem>
<asp:ListItem>中</asp:ListItem>
<asp:ListItem>差</asp:ListItem>
</asp:DropDownList></p>
<p><asp:Label ID="Label11" runat="server" Text="班主任评语" /><br />
<asp:TextBox ID="TextBox7" runat="server" TextMode="MultiLine" Rows="5" Columns="60" /></p>
<p><asp:Button ID="ADD_PI" runat="server" Text="增加" />
<asp:Button ID="EDIT_PI" runat="server" Text="编辑" />
<asp:Button ID="SAVE_PI" runat="server" Text="保存" />
<asp:Button ID="CLEA_PI" runat="server" Text="清除" />
<asp:Button ID="DEL_PI" runat="server" Text="删除" /></p>
<p><asp:Label ID="Label12" runat="server" Text="参考词汇类型:" />
<asp:LinkButton ID="LinkButton1" runat="server" Text="印象" />
<asp:LinkButton ID="LinkButton2" runat="server" Text="学习" />
<asp:LinkButton ID="LinkButton3" runat="server" Text="友爱" />
<asp:LinkButton ID="LinkButton4" runat="server" Text="特长" />
<asp:LinkButton ID="LinkButton5" runat="server" Text="班务" />
<asp:LinkButton ID="LinkButton6" runat="server" Text="问题" />
<asp:LinkButton ID="LinkButton7" runat="server" Text="希望" /></p>
<p><asp:Label ID="Label2" runat="server" Text="参考词汇语句" /><br />
<asp:ListBox ID="ListBox1" runat="server" Rows="8" />
<asp:Button ID="Button1" runat="server" Text="加入评语" /></p>
<p><asp:LinkButton ID="LinkButton8" runat="server" Text="返回" /></p>
</form>
</body>
</html>
