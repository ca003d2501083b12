<%@ Page Language="C#" AutoEventWireup="false" Inherits="User_UserErr" %>
<!DOCTYPE html>
<html>
<head runat="server"><title>系统提示信息</title>
<link href="../App_Themes/Win/StyleSheet.css" rel="stylesheet" type="text/css" /></head>
<body>
<form id="form1" runat="server">
<table style="margin:40px auto;width:400px;border:1px solid #99bbe8;padding:10px">
  <tr><th>系统提示信息</th></tr>
  <tr><td style="padding:10px"><asp:Label ID="tishi" runat="server" /></td></tr>
  <tr><td style="text-align:center"><asp:HyperLink ID="zhuanxiang" runat="server" Text="返回" /></td></tr>
</table>
</form>
</body>
</html>
