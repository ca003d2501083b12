<%@ Page Language="C#" AutoEventWireup="true" Inherits="Admin_Admin_main" %>
<!DOCTYPE html>
<html>
<head runat="server"><title>管理首页</title></head>
<body style="font-size:12px">
<form id="form1" runat="server">
<table border="1" cellpadding="4" style="border-collapse:collapse;margin:20px">
  <tr><th colspan="2">网站统计</th></tr>
  <tr><td>已审核及锁定的工作室</td><td><asp:Label ID="Label1" runat="server" /></td></tr>
  <tr><td>待审核的工作室</td><td><asp:Label ID="Label2" runat="server" /></td></tr>
  <tr><td>代练订单总数</td><td><asp:Label ID="Label3" runat="server" /></td></tr>
  <tr><td>待审核的订单</td><td><asp:Label ID="Label4" runat="server" /></td></tr>
</table>
</form>
</body>
</html>
