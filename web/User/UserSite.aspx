<%@ Page Language="C#" AutoEventWireup="false" Inherits="User_UserSite" %>
<!DOCTYPE html>
<html>
<head runat="server"><title>用户中心首页</title>
<link href="../App_Themes/Win/StyleSheet.css" rel="stylesheet" type="text/css" /></head>
<body>
<form id="form1" runat="server">
<table style="width:98%;border:1px solid #99bbe8;padding:6px">
  <tr><th colspan="2">欢迎您，<asp:Label ID="UserName" runat="server" /></th></tr>
  <tr><td>我的代练订单：</td><td><asp:Label ID="baodan" runat="server" /> 条</td></tr>
  <tr><td>未读站内信息：</td><td><a href="UserManage.aspx"><asp:Label ID="liuyan" runat="server" /> 条</a></td></tr>
  <tr><td>我的代练吧：</td><td><a href="../DLPage.aspx?ID=<% PID(); %>" target="_blank">查看我的代练吧主页</a></td></tr>
  <tr><th colspan="2">联系本站</th></tr>
  <tr><td>客服电话：</td><td><asp:Label ID="dianhua" runat="server" /></td></tr>
  <tr><td>客服邮箱：</td><td><asp:Label ID="email" runat="server" /></td></tr>
  <tr><td>客服QQ：</td><td><asp:Label ID="qq" runat="server" /></td></tr>
  <tr><td colspan="2"><asp:LinkButton ID="out" runat="server" Text="退出登录" /></td></tr>
</table>
</form>
</body>
</html>
