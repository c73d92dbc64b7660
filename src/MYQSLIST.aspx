<%@ Page Language="C#" AutoEventWireup="false" Inherits="WEBJWGL20.myqslist" %>
<!DOCTYPE html>
<html>
<head><meta charset="utf-8" /><title>成绩报表</title></head>
<body>
<form id="Form1" runat="server">
<h2><asp:Label ID="Label1" runat="server" Text="成绩报表" /></h2>
<p><asp:Label ID="Label2" runat="server" Text="年级" /> <asp:DropDownList ID="DropDownList1" runat="server" />
<asp:Label ID="Label3" runat="server" Text="班级" /> <asp:DropDownList ID="DropDownList2" runat="server" />
<asp:Label ID="Label4" runat="server" Text="学年度" /> <asp:DropDownList ID="DropDownList3" runat="server" />
<asp:Label ID="Label7" runat="server" Text="学期" />
<asp:DropDownList ID="Dropdownlist4" runat="server"><asp:ListItem>第一学期</asp:ListItem><asp:ListItem>第二学期</asp:ListItem></asp:DropDownList>
<asp:Label ID="Label8" runat="server" Text="考试类型" />
<asp:DropDownList ID="Dropdownlist5" runat="server"><asp:ListItem>中段</asp:ListItem><asp:ListItem>期末</asp:ListItem></asp:DropDownList>
<asp:Label ID="Label11" runat="server" Text="科别" />
<asp:DropDownList ID="Dropdownlist9" runat="server"><asp:ListItem>全级</asp:ListItem><asp:ListItem>文科</asp:ListItem><asp:ListItem>理科</asp:ListItem></asp:DropDownList></p>
<p><asp:Label ID="Label5" runat="server" Text="科目" />
<asp:CheckBoxList ID="CheckBoxList1" runat="server" AutoPostBack="True" RepeatDirection="Horizontal" RepeatLayout="Flow" /></p>
<p><asp:Button ID="Button1" runat="server" Text="成绩排名表" />
<asp:Button ID="Button2" runat="server" Text="成绩统计表" />
<asp:Button ID="Button4" runat="server" Text="学生评语条" />
<asp:Button ID="Button5" runat="server" Text="登分成绩表" /></p>
<p><asp:Label ID="Label6" runat="server" Text="比较考试:" />
<asp:Label ID="Label9" runat="server" Text="学年度" /> <asp:DropDownList ID="Dropdownlist6" runat="server" />
<asp:Label ID="Label10" runat="server" Text="学期" />
<asp:DropDownList ID="Dropdownlist7" runat="server"><asp:ListItem>第一学期</asp:ListItem><asp:ListItem>第二学期</asp:ListItem></asp:DropDownList>
<asp:Label ID="Label12" runat="server" Text="考试类型" />
<asp:DropDownList ID="Dropdownlist8" runat="server"><asp:ListItem>中段</asp:ListItem><asp:ListItem>期末</asp:ListItem></asp:DropDownList>
科别 <asp:DropDownList ID="Dropdownlist10" runat="server"><asp:ListItem>全级</asp:ListItem><asp:ListItem>文科</asp:ListItem><asp:ListItem>理科</asp:ListItem></asp:DropDownList>
<asp:Button ID="Button6" runat="server" Text="考试成绩比较表" /></p>
<p><asp:Button ID="Button3" runat="server" Text="返回" /></p>
</form>
</body>
</html>
