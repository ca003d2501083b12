<%@ Page Language="C#" AutoEventWireup="true" ValidateRequest="false" Inherits="Admin_AddMoveMentX" %>
<%@ Register Assembly="CuteEditor" Namespace="CuteEditor" TagPrefix="CE" %>
<!DOCTYPE html>
<html>
<head runat="server"><title>添加工作动态</title></head>
<body>
<form id="form1" runat="server">
<table width="98%" border="0" align="center" cellpadding="3" cellspacing="1" style="font-size:12px">
  <tr><th colspan="2" style="background:#449AE8;color:#fff">添加工作动态</th></tr>
  <tr><td width="80">动态标题：</td><td><asp:TextBox ID="txtMoveMentTitle" runat="server" Width="400" /></td></tr>
  <tr><td>动态内容：</td><td><CE:Editor ID="editMoveMentBody" runat="server" Width="600" Height="300" /></td></tr>
  <tr><td></td><td><asp:Button ID="btnAddHelp" runat="server" Text="添加动态" OnClick="btnAddHelp_Click" /></td></tr>
</table>
</form>
</body>
</html>
