<%@ Page Language="C#" AutoEventWireup="true" Inherits="Admin_Login" %>
<!DOCTYPE html>
<html>
<head runat="server"><title>管理员登录</title></head>
<body>
<form id="form1" runat="server">
<table style="margin:100px auto;border:1px solid #99bbe8;padding:10px">
  <tr><th colspan="2">后台管理登录</th></tr>
  <tr><td>用户名：</td><td><asp:TextBox ID="admin" runat="server" /></td></tr>
  <tr><td>密&nbsp;&nbsp;码：</td><td><asp:TextBox ID="UserPassword" runat="server" TextMode="Password" /></td></tr>
  <tr><td>验证码：</td><td><asp:TextBox ID="Validator" runat="server" Width="60" /> <asp:Image ID="ValidateImage" runat="server" /></td></tr>
  <tr><td colspan="2" style="text-align:center"><asp:ImageButton ID="btnLogin" runat="server" AlternateText="登录" ImageUrl="~/images/login.png" OnClick="btnLogin_Click" /></td></tr>
</table>
</form>
</body>
</html>
