<%@ Page Language="C#" AutoEventWireup="false" ValidateRequest="false" Inherits="User_AnnouncementAdd" %>
<%@ Register Assembly="CuteEditor" Namespace="CuteEditor" TagPrefix="CE" %>
<!DOCTYPE html>
<html>
<head runat="server"><title>发布公告</title>
<link href="../App_Themes/Win/StyleSheet.css" rel="stylesheet" type="text/css" /></head>
<body>
<form id="form1" runat="server">
<table style="width:98%;border:1px solid #99bbe8;padding:6px">
  <tr><th colspan="2">发布公告　<a href="Announcement.aspx">我的公告</a></th></tr>
  <tr><td>公告标题：</td><td><asp:TextBox ID="Title" runat="server" Width="400" MaxLength="100" /></td></tr>
  <tr><td>公告内容：</td><td><CE:Editor ID="xinxi" runat="server" Width="600" Height="300" /></td></tr>
  <tr><td colspan="2" style="text-align:center"><asp:Button ID="gonggao" runat="server" Text="发布公告" /></td></tr>
</table>
</form>
</body>
</html>
