<%@ Page Language="C#" AutoEventWireup="false" Inherits="WEBJWGL20.ADOCONNERR" %>
<!DOCTYPE html>
<html>
<head><meta charset="utf-8" /><title>数据库连接错误</title></head>
<body>
<p>数据库连接错误: <asp:Label ID="Label1" runat="server" /></p>
<p><a href="INDEX.ASPX">返回</a></p>
</body>
</html>
