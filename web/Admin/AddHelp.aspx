<%@ Page Language="C#" AutoEventWireup="true" ValidateRequest="false" Inherits="Admin_AddHelp" %>
<%@ Register Assembly="CuteEditor" Namespace="CuteEditor" TagPrefix="CE" %>
<!DOCTYPE html>
<html>
<head runat="server"><title>添加帮助</title></head>
<body>
<form id="form1" runat="server">
<table width="98%" border="0" align="center" cellpadding="3" cellspacing="1" style="font-size:12px">
  <tr><th colspan="2" style="background:#449AE8;color:#fff">添加帮助</th></tr>
  <tr><td width="80">帮助对象：</td><td>
    <asp:DropDownList ID="dllTo" runat="server">
      <asp:ListItem Value="0">网站用户</asp:ListItem>
      <asp:ListItem Value="1">代练工作室</asp:ListItem>
    </asp:DropDownList></td></tr>
  <tr><td>帮助标题：</td><td><asp:TextBox ID="txtHelpTitle" runat="server" Width="400" /></td></tr>
  <tr><td>帮助内容：</td><td><CE:Editor ID="editHelpBody" runat="server" Width="600" Height="300" /></td></tr>
  <tr><td></td><td><asp:Button ID="btnAddHelp" runat="server" Text="添加帮助" OnClick="btnAddHelp_Click" /></td></tr>
</table>
</form>
</body>
</html>
