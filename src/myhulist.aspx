<%@ Page Language="C#" AutoEventWireup="false" Inherits="WEBJWGL20.myhulist" %>
<!DOCTYPE html>
<html>
<head><meta charset="utf-8" /><title>学生学籍名单</title></head>
<body>
<form id="Form1" runat="server">
<h2><asp:Label ID="Label1" runat="server" Text="学生学籍名单查询" /></h2>
<p><asp:Label ID="Label2" runat="server" Text="年级" /> <asp:DropDownList ID="DropDownList1" runat="server" />
<asp:Label ID="Label3" runat="server" Text="班级" /> <asp:DropDownList ID="DropDownList2" runat="server" />
<asp:Label ID="Label4" runat="server" Text="学年度" /> <asp:DropDownList ID="DropDownList3" runat="server" /></p>
<p><asp:Label ID="Label5" runat="server" Text="类别" /></p>
<asp:RadioButtonList ID="RadioButtonList1" runat="server" RepeatDirection="Horizontal">
<asp:ListItem Value="1" Selected="True">在校</asp:ListItem>
<asp:ListItem Value="2">退学</asp:ListItem>
<asp:ListItem Value="3">休学</asp:ListItem>
<asp:ListItem Value="4">转学</asp:ListItem>
</asp:RadioButtonList>
<p><asp:Label ID="Label6" runat="server" Text="列出项目" /></p>
<asp:CheckBoxList ID="CheckBoxList1" runat="server" RepeatColumns="6">
<asp:ListItem Value="学号" Selected="True">学号</asp:ListItem>
<asp:ListItem Value="统编号">统编号</asp:ListItem>
<asp:ListItem Value="姓名" Selected="True">姓名</asp:ListItem>
<asp:ListItem Value="性别">性别</asp:ListItem>
<asp:ListItem Value="出生">出生</asp:ListItem>
<asp:ListItem Value="年龄">年龄</asp:ListItem>
<asp:ListItem Value="民族">民族</asp:ListItem>
<asp:ListItem Value="籍贯">籍贯</asp:ListItem>
<asp:ListItem Value="政治面貌">政治面貌</asp:ListItem>
<asp:ListItem Value="班别">班别</asp:ListItem>
<asp:ListItem Value="入学时间">入学时间</asp:ListItem>
<asp:ListItem Value="入学方式">入学方式</asp:ListItem>
<asp:ListItem Value="户口所在地">户口所在地</asp:ListItem>
<asp:ListItem Value="家长姓名">家长姓名</asp:ListItem>
<asp:ListItem Value="家长职业">家长职业</asp:ListItem>
<asp:ListItem Value="家庭地址">家庭地址</asp:ListItem>
<asp:ListItem Value="家庭详址">家庭详址</asp:ListItem>
<asp:ListItem Value="电话">电话</asp:ListItem>
<asp:ListItem Value="学籍变动">学籍变动</asp:ListItem>
<asp:ListItem Value="变动时间">变动时间</asp:ListItem>
<asp:ListItem Value="变动原因">变动原因</asp:ListItem>
<asp:ListItem Value="变动去向">变动去向</asp:ListItem>
</asp:CheckBoxList>
<p><asp:Button ID="Button1" runat="server" Text="查询" />
<asp:Button ID="Button3" runat="server" Text="打印名单" />
<asp:LinkButton ID="LinkButton1" runat="server" Text="返回" /></p>
</form>
</body>
</html>
