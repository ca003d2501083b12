<%@ Page Language="C#" AutoEventWireup="true" Inherits="Admin_admin_wz" %>
<!DOCTYPE html>
<html>
<head><title>网站设置</title></head>
<body style="font-size:12px">
<table border="1" cellpadding="4" style="border-collapse:collapse;margin:20px">
  <tr><th>网站设置</th></tr>
  <tr><td><a href="AddAgree.aspx">用户协议</a></td></tr>
  <tr><td><a href="GameOrderX.aspx">代练下单协议</a></td></tr>
  <tr><td><a href="Addgg.aspx">广告服务</a></td></tr>
  <tr><td><a href="AddGuang.aspx">广告管理</a></td></tr>
  <tr><td><a href="OnLineManageX.aspx">在线客服</a></td></tr>
  <tr><td><a href="PayMentManage.aspx">银行账户</a></td></tr>
  <tr><td><a href="OnLinePayManage.aspx">在线支付设置</a></td></tr>
</table>
</body>
</html>
