<%@ Page Language="C#" AutoEventWireup="false" Inherits="User_UserManageShow" %>
<!DOCTYPE html>
<html>
<head runat="server"><title>查看信息</title>
<link href="../App_Themes/Win/StyleSheet.css" rel="stylesheet" type="text/css" /></head>
<body>
<form id="form1" runat="server">
<table style="width:98%;border:1px solid #99bbe8;padding:6px">
  <tr><th colspan="2">查看信息　<a href="UserManage.aspx">返回站内信息</a></th></tr>
  <tr><td>发件人：</td><td><asp:Label ID="NickName" runat="server" /></td></tr>
  <tr><td>标题：</td><td><asp:Label ID="LeaveTitle" runat="server" /></td></tr>
  <tr><td>内容：</td><td><asp:Label ID="LeaveBody" runat="server" /></td></tr>
  <tr><td>回复内容：</td><td><asp:TextBox ID="ReplyContent" runat="server" TextMode="MultiLine" Rows="6" Columns="70" /></td></tr>
  <tr><td>回复时间：</td><td><asp:Label ID="ReplyTime" runat="server" /></td></tr>
  <tr><td colspan="2" style="text-align:center"><asp:Button ID="reixinxi" runat="server" Text="回复" /></td></tr>
</table>
</form>
</body>
</html>
