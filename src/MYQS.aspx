<%@ Page Language="C#" AutoEventWireup="false" Inherits="WEBJWGL20.myqs" %>
<!DOCTYPE html>
<html>
<head><meta charset="utf-8" /><title>成绩数据</title></head>
<body>
<form id="Form1" runat="server">
<h2><asp:Label ID="Label1" runat="server" Text="成绩数据创建与录入" /></h2>
<p><asp:Label ID="Label3" runat="server" Text="年级" /> <asp:DropDownList ID="DropDownList1" runat="server" />
<asp:Label ID="Label4" runat="server" Text="班级" /> <asp:DropDownList ID="DropDownList2" runat="server" />
<asp:Label ID="Label5" runat="server" Text="学年度" /> <asp:DropDownList ID="DropDownList3" runat="server" /></p>
<p><asp:Label ID="Label6" runat="server" Text="学期" />
<asp:DropDownList ID="DropDownList4" runat="server"><asp:ListItem>第一学期</asp:ListItem><asp:ListItem>第二学期</asp:ListItem></asp:DropDownList>
<asp:Label ID="Label7" runat="server" Text="考试类型" />
<asp:DropDownList ID="DropDownList5" runat="server"><asp:ListItem>中段</asp:ListItem><asp:ListItem>期末</asp:ListItem></asp:DropDownList>
<asp:Label ID="Label8" runat="server" Text="科目" /> <asp:DropDownList ID="DropDownList6" runat="server" />
<asp:Label ID="Label9" runat="server" Text="科别" />
<asp:DropDownList ID="DropDownList7" runat="server"><asp:ListItem>文科</asp:ListItem><asp:ListItem>理科</asp:ListItem></asp:DropDownList></p>
<p>排序 <asp:RadioButtonList ID="RadioButtonList1" runat="server" RepeatDirection="Horizontal" RepeatLayout="Flow">
<asp:ListItem Value="1" Selected="True">按学号</asp:ListItem><asp:ListItem Value="2">按姓名</asp:ListItem></asp:RadioButtonList></p>
<p><asp:Button ID="Button2" runat="server" Text="创建成绩数据" />
<asp:Button ID="BUTTON1" runat="server" Text="录入成绩" />
<asp:Button ID="Button4" runat="server" Text="刷新" />
<asp:Button ID="Button3" runat="server" Text="返回" /></p>
<p><asp:Label ID="Label2" runat="server" /></p>
</form>
</body>
</html>
