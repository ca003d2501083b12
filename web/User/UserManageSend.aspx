<%@ Page Language="C#" AutoEventWireup="false" Inherits="User_UserManageSend" %>
<!DOCTYPE html>
<html>
<head runat="server"><title>发送信息</title>
<link href="../App_Themes/Win/StyleSheet.css" rel="stylesheet" type="text/css" /></head>
<body>
<form id="form1" runat="server">
<table style="width:98%;border:1px solid #99bbe8;padding:6px">
  <tr><th colspan="2">给本站发送信息　<a href="UserManage.aspx">站内信息</a></th></tr>
  <tr><td>标题：</td><td><asp:TextBox ID="Title" runat="server" Width="400" MaxLength="100" /></td></tr>
  <tr><td>内容：</td><td><asp:TextBox ID="xinxi" runat="server" TextMode="MultiLine" Rows="10" Columns="70" /></td></tr>
  <tr><td colspan="2" style="text-align:center"><asp:Button ID="gonggao" runat="server" Text="发送信息" /></td></tr>
</table>
</form>
</body>
</html>
