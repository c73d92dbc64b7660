<%@ Page Language="C#" AutoEventWireup="false" %>
<!DOCTYPE html>
<html>
<head><meta charset="utf-8" /><title>未注册</title></head>
<body>
<p>本网站尚未注册,不能使用。</p>
<p><a href="JWGLADDJUS.aspx">注册</a></p>
</body>
</html>
