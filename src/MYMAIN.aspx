<%@ Page Language="C#" AutoEventWireup="false" Inherits="WEBJWGL20.MYMAIN" %>
<!DOCTYPE html>
<html>
<head><meta charset="utf-8" /><title>主菜单</title></head>
<body>
<h2>学生信息平台主菜单</h2>
<ul>
<li><a href="MYADDSCHOOLNAME.aspx">学校信息</a></li>
<li><a href="NEJ.aspx">年级设置</a></li>
<li><a href="PBJ.aspx">班级设置</a></li>
<li><a href="WEBKIM.aspx">科目设置</a></li>
<li><a href="myJWGL_LOG.aspx">用户管理</a></li>
<li><a href="myhulist.aspx">学生名册</a></li>
<li><a href="MYQS.aspx">成绩录入</a></li>
<li><a href="MYQSLIST.aspx">成绩统计</a></li>
<li><a href="MYDEYEPY.aspx">德育评语与奖罚</a></li>
<li><a href="SERVEREDIT.ASPX">SQL服务器设置</a></li>
<li><a href="VFPDATAPATH.aspx">VFP数据库路径</a></li>
<li><a href="INDEX.ASPX">返回登陆页</a></li>
</ul>
</body>
</html>
