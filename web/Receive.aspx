<%@ Page Language="C#" AutoEventWireup="true" Inherits="Receive" %>
<!DOCTYPE html>
<html>
<head runat="server"><title>支付结果</title></head>
<body>
<div style="text-align:center;margin-top:80px">
<% if (status_msg == "ok" && v_pstatus == "20") { %>
  <p>支付成功！订单编号：<%= HttpUtility.HtmlEncode(v_oid) %>，支付金额：<%= HttpUtility.HtmlEncode(v_amount) %> 元</p>
<% } else if (status_msg == "ok") { %>
  <p>支付未成功：<%= HttpUtility.HtmlEncode(v_pstring) %>（订单编号：<%= HttpUtility.HtmlEncode(v_oid) %>）</p>
<% } else { %>
  <p>支付结果校验失败（error）</p>
<% } %>
  <p>状态：<%= status_msg %></p>
  <p><a href="Default.aspx">返回首页</a></p>
</div>
</body>
</html>
