<%@ Page Language="C#" AutoEventWireup="true" Inherits="Admin_game" %>
<!DOCTYPE html>
<html>
<head runat="server"><title>游戏关注度统计</title></head>
<body>
<form id="form1" runat="server">
<table width="98%" border="0" align="center" cellpadding="3" cellspacing="1" style="font-size:12px">
  <tr><th colspan="3" style="background:#449AE8;color:#fff">游戏关注度统计</th></tr>
  <asp:Repeater ID="Repeater1" runat="server" OnItemDataBound="Repeater1_ItemDataBound">
    <ItemTemplate>
  <tr>
    <td width="150"><%# Eval("GameName") %></td>
    <td width="300"><div style="background:#449AE8;height:12px;width:<asp:Literal ID="Wid" runat="server" />"></div></td>
    <td><asp:Label ID="bi" runat="server" /></td>
  </tr>
    </ItemTemplate>
  </asp:Repeater>
</table>
</form>
</body>
</html>
