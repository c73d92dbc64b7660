<%@ Page Language="C#" AutoEventWireup="false" Inherits="WEBJWGL20.listdatahu2" %>
<!DOCTYPE html>
<html>
<head><meta charset="utf-8" /><title>学籍查询</title></head>
<body>
<form id="Form1" runat="server">
<h2><asp:Label ID="Label1" runat="server" /></h2>
<p><asp:Image ID="HUImage1" runat="server" AlternateText="照片" /></p>
<p><asp:Label ID="Label3" runat="server" Text="学号" /> <asp:TextBox ID="HUTEXT1" runat="server" />
<asp:Label ID="Label4" runat="server" Text="统编号" /> <asp:TextBox ID="HUTEXT2" runat="server" />
<asp:Label ID="Label5" runat="server" Text="姓名" /> <asp:TextBox ID="HUTEXT3" runat="server" /></p>
<p><asp:Label ID="Label6" runat="server" Text="性别" />
<asp:RadioButtonList ID="hubList1" runat="server" RepeatDirection="Horizontal" RepeatLayout="Flow">
<asp:ListItem>男</asp:ListItem>
<asp:ListItem>女</asp:ListItem>
</asp:RadioButtonList>
<asp:Label ID="Label7" runat="server" Text="出生" /> <asp:TextBox ID="HUTEXT4" runat="server" />
<asp:Label ID="Label8" runat="server" Text="年龄" /> <asp:TextBox ID="HUTEXT5" runat="server" /></p>
<p><asp:Label ID="Label9" runat="server" Text="民族" /> <asp:TextBox ID="HUTEXT16" runat="server" />
<asp:Label ID="Label10" runat="server" Text="籍贯" /> <asp:TextBox ID="HUTEXT6" runat="server" />
<asp:Label ID="Label11" runat="server" Text="政治面貌" /> <asp:TextBox ID="HUTEXT14" runat="server" /></p>
<p><asp:Label ID="Label12" runat="server" Text="班别" /> <asp:TextBox ID="hutext15" runat="server" />
<asp:Label ID="Label13" runat="server" Text="入学时间" /> <asp:TextBox ID="HUTEXT7" runat="server" />
<asp:Label ID="Label14" runat="server" Text="入学方式" />
<asp:DropDownList ID="HUList1" runat="server">
<asp:ListItem></asp:ListItem>
<asp:ListItem>统招</asp:ListItem>
<asp:ListItem>择校</asp:ListItem>
<asp:ListItem>借读</asp:ListItem>
<asp:ListItem>转入</asp:ListItem>
</asp:DropDownList></p>
<p><asp:Label ID="Label15" runat="server" Text="户口所在地" />
<asp:DropDownList ID="HUList2" runat="server">
<asp:ListItem></asp:ListItem>
<asp:ListItem>城镇</asp:ListItem>
<asp:ListItem>农村</asp:ListItem>
</asp:DropDownList>
<asp:Label ID="Label16" runat="server" Text="家长姓名" /> <asp:TextBox ID="HUTEXT8" runat="server" />
<asp:Label ID="Label17" runat="server" Text="家长职业" />
<asp:DropDownList ID="HUList3" runat="server">
<asp:ListItem></asp:ListItem>
<asp:ListItem>工人</asp:ListItem>
<asp:ListItem>农民</asp:ListItem>
<asp:ListItem>干部</asp:ListItem>
<asp:ListItem>教师</asp:ListItem>
<asp:ListItem>个体</asp:ListItem>
<asp:ListItem>其他</asp:ListItem>
</asp:DropDownList></p>
<p><asp:Label ID="Label18" runat="server" Text="家庭地址" /> <asp:TextBox ID="HUTEXT9" runat="server" />
<asp:Label ID="Label19" runat="server" Text="电话" /> <asp:TextBox ID="HUTEXT10" runat="server" /></p>
<p><asp:Label ID="Label20" runat="server" Text="家庭详址" /> <asp:TextBox ID="HUTEXT11" runat="server" /></p>
<p><asp:Label ID="Label21" runat="server" Text="学籍变动" />
<asp:DropDownList ID="HUList4" runat="server">
<asp:ListItem></asp:ListItem>
<asp:ListItem>入</asp:ListItem>
<asp:ListItem>复</asp:ListItem>
<asp:ListItem>退</asp:ListItem>
<asp:ListItem>休</asp:ListItem>
<asp:ListItem>出</asp:ListItem>
</asp:DropDownList>
<asp:Label ID="Label22" runat="server" Text="变动时间" /> <asp:TextBox ID="HUTEXT12" runat="server" />
<asp:Label ID="Label23" runat="server" Text="变动原因" />
<asp:DropDownList ID="HUList5" runat="server">
<asp:ListItem></asp:ListItem>
<asp:ListItem>病休</asp:ListItem>
<asp:ListItem>转学</asp:ListItem>
<asp:ListItem>退学</asp:ListItem>
<asp:ListItem>其他</asp:ListItem>
</asp:DropDownList>
<asp:Label ID="Label26" runat="server" Text="变动去向" /> <asp:TextBox ID="HUTEXT13" runat="server" /></p>
<p><asp:LinkButton ID="LinkButton5" runat="server" Text="历年考试成绩" />
<asp:LinkButton ID="LinkButton6" runat="server" Text="历年获奖处分" />
<asp:LinkButton ID="LinkButton7" runat="server" Text="历年德育及评语" />
<asp:LinkButton ID="LinkButton1" runat="server" Text="返回" /></p>
<h3><asp:Label ID="Label28" runat="server" /></h3>
<asp:DataGrid ID="DataGrid1" runat="server" AutoGenerateColumns="True" />
</form>
</body>
</html>
