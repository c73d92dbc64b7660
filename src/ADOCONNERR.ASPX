<%@ Page Language="C#" AutoEventWireup="false" %>
<!DOCTYPE html>
<html>
<head><meta charset="utf-8" /><title>数据库连接错误</title></head>
<body>
<p>数据库连接错误: 远程数据库或主机已关闭,或者网络不通,或者数据库未设置完全共享。</p>
<p><a href="INDEX.ASPX">返回</a></p>
</body>
</html>
