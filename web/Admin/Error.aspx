<%@ Page Language="C#" AutoEventWireup="true" Inherits="Admin_Error" %>
<!DOCTYPE html>
<html>
<head><title>没有权限</title></head>
<body style="font-size:12px">
<div style="text-align:center;margin-top:100px">对不起，您没有访问此页面的权限！<br /><br /><a href="Admin_main.aspx">返回管理首页</a></div>
</body>
</html>
