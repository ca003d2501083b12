<%@ Page Language="C#" AutoEventWireup="true" Inherits="Admin_AddGameX" %>
<!DOCTYPE html>
<html>
<head runat="server"><title>添加代练游戏</title></head>
<body>
<form id="form1" runat="server">
<table width="98%" border="0" align="center" cellpadding="3" cellspacing="1" style="font-size:12px">
  <tr><th colspan="2" style="background:#449AE8;color:#fff">添加代练游戏</th></tr>
  <tr><td width="100">游戏名称：</td><td><asp:TextBox ID="txtGameName" runat="server" Width="200" /></td></tr>
  <tr><td>最高级别：</td><td><asp:TextBox ID="txtGameRank" runat="server" Width="80" /></td></tr>
  <tr><td></td><td><asp:Button ID="btnSave" runat="server" Text="添加游戏" OnClick="btnSave_Click" /></td></tr>
</table>
</form>
</body>
</html>
